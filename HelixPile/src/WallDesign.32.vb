' Fills a PlateSupportData for one wall at one construction step, giving each element of a
' WallSection a span length (Lux) and a lower bound (LowerBound). SetFromWallType chooses the
' soldier-pile, continuous-wall or combined-wall routine from the wall type and its flags.
' SetFromWallSegment3D first turns the walers, anchors and slabs on a wall segment into temporary
' supports, then goes through SetFromWallType. Each routine collects the supports active at the
' step and sorts their element indices. It then cuts them at the excavation node bb(step), appends
' bb, and gives each element the gap between the supports that bracket it.
Partial Module WallDesign

    Partial Public Class PlateSupportData

        ''' <summary>
        ''' Set to bb(A_Step) by the soldier-pile and combined-wall routines. The continuous-wall
        ''' routine keeps that value in a local and leaves this field as it was.
        ''' </summary>
        Public LastIndex As Integer

        ''' <summary>
        ''' Types 1, 5 and 9, and types 2 and 3 without reinforcement, use the continuous-wall
        ''' routine with the same resource value for both bounds. Type 10 passes 0 and |Lb|, type 11
        ''' passes 0 only when UseWallAxial is set, and type 8 goes to the combined-wall routine on
        ''' both branches. Every other path returns without touching Lux or LowerBound, so they keep
        ''' what they held. This includes type 0 with reinforcement outside the two class indices,
        ''' type 2 or 3 with reinforcement, and unlisted types.
        ''' </summary>
        Public Sub SetFromWallType(ByRef A_Section As WallAnalysis3.WallSection, ByRef A_Stages As List(Of SoilReinforcement.Support), ByRef A_WallIndex As Integer, ByRef A_Step As Integer, ByRef A_StageSettings As StageListHelpers.StageSettings, ByRef A_Wall As Wall)

            Select Case A_Wall.WallType
                Case 0
                    ' Type 0 reaches the soldier-pile routine for either of two class indices or
                    ' when reinforcement is off, each time passing the wall's Lb as Absr.
                    If A_Wall.WallTypeClassIndex = BinaryResources.GetInt(78) Then
                        SetFromWallResultsSoldierPile(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings, A_Wall.Lb)
                        Exit Sub
                    End If
                    If A_Wall.WallTypeClassIndex = BinaryResources.GetInt(172) Then
                        SetFromWallResultsSoldierPile(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings, A_Wall.Lb)
                        Exit Sub
                    End If
                    If A_Wall.UseReinforcement = False Then
                        SetFromWallResultsSoldierPile(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings, A_Wall.Lb)
                        Exit Sub
                    End If

                Case 1
                    SetFromWallResultsContinuousWall(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings, BinaryResources.GetDouble(241), BinaryResources.GetDouble(241))

                Case 2
                    If A_Wall.UseReinforcement Then
                        If A_Wall.UsePlainConcrete Then

                        End If
                    Else
                        If A_Wall.HasReinforcedSecondaryPile Then
                            SetFromWallResultsContinuousWall(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings, BinaryResources.GetDouble(241), BinaryResources.GetDouble(241))
                        Else
                            SetFromWallResultsContinuousWall(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings, BinaryResources.GetDouble(241), BinaryResources.GetDouble(241))
                        End If
                    End If

                Case 3
                    If A_Wall.UseReinforcement = False Then
                        SetFromWallResultsContinuousWall(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings, BinaryResources.GetDouble(241), BinaryResources.GetDouble(241))
                    Else
                        If A_Wall.UsePlainConcrete Then

                        End If
                    End If

                Case 5
                    SetFromWallResultsContinuousWall(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings, BinaryResources.GetDouble(241), BinaryResources.GetDouble(241))

                Case 8
                    If A_Wall.WallTypeClassIndex = BinaryResources.GetInt(173) Then
                        SetFromCombinedWall(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings)
                    Else
                        SetFromCombinedWall(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings)
                    End If

                Case 9
                    SetFromWallResultsContinuousWall(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings, BinaryResources.GetDouble(241), BinaryResources.GetDouble(241))

                Case 10
                    ' Absr is zero here, so LowerBound inside the spans is zero. |Lb| (Absr2) is
                    ' used above the surface when there are no supports, and below bb (the excavation node)
                    ' in the exception path.
                    SetFromWallResultsContinuousWall(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings, 0.0, Math.Abs(A_Wall.Lb))

                Case 11
                    If A_StageSettings.UseWallAxial Then
                        ' With Absr 0, LowerBound is zero inside spans and below bb. The resource
                        ' value appears only above the surface when there are no supports, or
                        ' below bb if the walk fails.
                        SetFromWallResultsContinuousWall(A_Section, A_Stages, A_WallIndex, A_Step, A_StageSettings, 0.0, BinaryResources.GetDouble(241))
                    End If

            End Select
        End Sub

        ''' <summary>
        ''' Soldier-pile spans. Absr is the LowerBound inside spans and, at the end of the normal
        ''' walk, a floor for both Lux and LowerBound of every element.
        ''' </summary>
        Public Sub SetFromWallResultsSoldierPile(ByRef A_Section As WallAnalysis3.WallSection, ByRef A_Stages As List(Of SoilReinforcement.Support), ByRef A_WallIndex As Integer, ByRef A_Step As Integer, ByRef StageStart As StageListHelpers.StageSettings, ByRef Absr As Double)
            ' Count is the element upper bound, so Lux and LowerBound hold one zeroed entry per
            ' element from 0 to Count. The index arrays are erased so the ReDim Preserve calls
            ' below rebuild them from nothing.
            Me.Count = A_Section.GetElementUpperBound()
            ReDim Me.Lux(Me.Count)
            ReDim Me.LowerBound(Me.Count)

            Erase Me.ElevationIndices
            Erase Me.ElementIndices

            Dim m_Dy As Double
            Try
                For i As Integer = 0 To A_Stages.Count - 1
                    ' A support counts when it is active at A_Step and either of its ends is on
                    ' this wall. ActiveCount rises from its value on entry, so from -1 the first
                    ' support lands at index 0. ElevationIndices gets the element found for the
                    ' support elevation, and ElementIndices gets the support's position in
                    ' A_Stages.
                    If (A_Stages(i).IsActive(A_Step) AndAlso (A_Stages(i).WallIndex = A_WallIndex Or A_Stages(i).WallIndexEnd = A_WallIndex)) Then
                        Me.ActiveCount += 1
                        ReDim Preserve Me.ElevationIndices(Me.ActiveCount)
                        ReDim Preserve Me.ElementIndices(Me.ActiveCount)
                        Me.ElevationIndices(Me.ActiveCount) = Find_iAtEL(A_Section, A_Stages(i).Elevation)
                        Me.ElementIndices(Me.ActiveCount) = i
                    End If
                Next
            Catch ex As Exception
                ' A failure while collecting is treated as having no supports.
                Me.ActiveCount = -1
            End Try

            ' If the no-support branch throws, the error is swallowed and ActiveCount stays
            ' negative. Starting from -1, the steps below then build a single span down to bb.
            Try
                ' With no supports, elements whose ElementLengths value is at or above the lower
                ' surface end get one span from ElementLengths(0) down to it, clamped at zero. The
                ' last left-surface point and first right-surface point are compared. For example,
                ' with ElementLengths(0) = 10 and surface ends at Y 6 and 4, MinElevation is 4 and
                ' those elements get a span of 6.
                If Me.ActiveCount < 0 Then
                    Dim n As Integer = StageStart.LeftSurface.GetUpperBound(0)
                    Me.MinElevation = Math.Min(StageStart.LeftSurface(n).Y, StageStart.RightSurface(0).Y)
                    For i As Integer = 0 To A_Section.GetElementUpperBound()
                        If A_Section.ElementLengths(i) >= Me.MinElevation Then
                            Me.Lux(i) = Math.Max(A_Section.ElementLengths(0) - Me.MinElevation, 0.0)
                            Me.LowerBound(i) = Absr
                        Else
                            Me.Lux(i) = 0.0
                            Me.LowerBound(i) = 0.0
                        End If
                    Next
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            'Sort the element indices in ascending order
            For i As Integer = 0 To Me.ActiveCount
                ' Exchange sort by element index, ascending, swapping ElementIndices alongside so
                ' each support keeps its stage index. After it, supports run from the top element
                ' downward.
                For j As Integer = i To Me.ActiveCount
                    If Me.ElevationIndices(i) > Me.ElevationIndices(j) Then
                        Dim m_Temp_At_EL As Integer = Me.ElevationIndices(i)
                        Dim m_Temp_WP_At_EL As Integer = Me.ElementIndices(i)
                        Me.ElevationIndices(i) = Me.ElevationIndices(j)
                        Me.ElementIndices(i) = Me.ElementIndices(j)
                        Me.ElevationIndices(j) = m_Temp_At_EL
                        Me.ElementIndices(j) = m_Temp_WP_At_EL
                    End If
                Next
            Next

            Me.LastIndex = A_Section.bb(A_Step)

            For i As Integer = 0 To Me.ActiveCount
                ' Supports deeper than bb are left out, and because the list is sorted the first
                ' one found cuts off the rest. If that is position 0, ActiveCount becomes -1 and
                ' both arrays become empty.
                If Me.ElevationIndices(i) > Me.LastIndex Then
                    Me.ActiveCount = i - 1
                    ReDim Preserve Me.ElevationIndices(Me.ActiveCount)
                    ReDim Preserve Me.ElementIndices(Me.ActiveCount)
                    Exit For
                End If
            Next

            ' bb becomes the last entry, so the final span ends at the excavation node and k has
            ' an end marker. Only ElevationIndices grows, so this entry has no stage in
            ' ElementIndices.
            Me.ActiveCount += 1
            ReDim Preserve Me.ElevationIndices(Me.ActiveCount)

            Me.ElevationIndices(Me.ActiveCount) = A_Section.bb(A_Step)

            Me.MinElevation = Math.Min(StageStart.LeftSurface(StageStart.LeftSurface.GetUpperBound(0)).Y, StageStart.RightSurface(0).Y)

            Try
                ' The first span runs from the top to the first support. For example, supports at
                ' elements 3 and 7 with bb 10 give ElevationIndices 3, 7, 10. Elements 0 to 4 then
                ' get ElementLengths(0)-ElementLengths(3), 5 to 8 get
                ' ElementLengths(3)-ElementLengths(7), and 9 and 10 get
                ' ElementLengths(7)-ElementLengths(10).
                m_Dy = A_Section.ElementLengths(0) - A_Section.ElementLengths(Me.ElevationIndices(0))
                Dim k As Integer = 0
                For i As Integer = 0 To A_Section.GetElementUpperBound()
                    ' When bb is the only entry (ActiveCount 0), k never moves and every element
                    ' down to bb gets the full height from the top.
                    If i <= A_Section.bb(A_Step) Then
                        Me.Lux(i) = m_Dy
                        Me.LowerBound(i) = Absr

                        ' k advances only after Lux(i) has been written, so the new span starts
                        ' one element after the first element past a support. Inside this branch i
                        ' never exceeds bb (the excavation node), the last entry, so k stays within
                        ' ElevationIndices.
                        If i > Me.ElevationIndices(k) And Me.ActiveCount > 0 Then
                            k += 1
                            m_Dy = A_Section.ElementLengths(Me.ElevationIndices(k - 1)) - A_Section.ElementLengths(Me.ElevationIndices(k))
                        End If

                    Else
                        Me.Lux(Me.Count) = 0.0
                        Me.LowerBound(Me.Count) = 0.0
                    End If
                    ' Applied to every element, including those below bb (the excavation node).
                    Me.Lux(i) = Math.Max(Me.Lux(i), Absr)
                    Me.LowerBound(i) = Math.Max(Me.LowerBound(i), Absr)
                Next
            Catch ex As Exception
                ' On failure, one span from the top to bb (the excavation node) covers every element down to
                ' it.
                m_Dy = A_Section.ElementLengths(0) - A_Section.ElementLengths(A_Section.bb(A_Step))
                ' Unlike the normal walk, nothing here raises Lux or LowerBound to Absr, and
                ' elements below bb stay at zero.
                For i As Integer = 0 To A_Section.GetElementUpperBound()
                    If i <= A_Section.bb(A_Step) Then
                        Me.Lux(i) = m_Dy
                        Me.LowerBound(i) = Absr
                    Else
                        Me.Lux(i) = 0.0
                        Me.LowerBound(i) = 0.0
                    End If
                Next

            End Try
        End Sub

        ''' <summary>
        ''' Spans for continuous walls. Absr is the LowerBound inside spans and its floor when there
        ''' are no supports. Absr2 is the LowerBound above the surface when there are no supports,
        ''' and below bb (the excavation node) in the exception path. Unlike the soldier-pile routine, Lux is
        ''' not raised to Absr here.
        ''' </summary>
        Public Sub SetFromWallResultsContinuousWall(ByRef A_Section As WallAnalysis3.WallSection, ByRef A_Stages As List(Of SoilReinforcement.Support), ByRef A_WallIndex As Integer, ByRef A_Step As Integer, ByRef StageStart As StageListHelpers.StageSettings, Optional Absr As Double = 0.01, Optional Absr2 As Double = 0.01)
            ' Setup, support collection, sorting and cutting at bb follow the soldier-pile
            ' routine; only the values written differ.
            Me.Count = A_Section.GetElementUpperBound()
            ReDim Me.Lux(Me.Count)
            ReDim Me.LowerBound(Me.Count)

            Erase Me.ElevationIndices
            Erase Me.ElementIndices

            Dim m_Dy As Double
            Try
                For i As Integer = 0 To A_Stages.Count - 1
                    If (A_Stages(i).IsActive(A_Step) AndAlso (A_Stages(i).WallIndex = A_WallIndex Or A_Stages(i).WallIndexEnd = A_WallIndex)) Then
                        Me.ActiveCount += 1
                        ReDim Preserve Me.ElevationIndices(Me.ActiveCount)
                        ReDim Preserve Me.ElementIndices(Me.ActiveCount)
                        Me.ElevationIndices(Me.ActiveCount) = Find_iAtEL(A_Section, A_Stages(i).Elevation)
                        Me.ElementIndices(Me.ActiveCount) = i
                    End If
                Next
            Catch ex As Exception
                Me.ActiveCount = -1
            End Try

            Try
                ' Here LowerBound is Absr2 at or above the surface and is then floored at Absr
                ' everywhere, so elements below the surface end at Absr, not zero. With type 10's
                ' Absr 0 and Absr2 |Lb|, elements above the surface get |Lb| and the rest get 0.
                If Me.ActiveCount < 0 Then
                    Dim j As Integer = StageStart.LeftSurface.GetUpperBound(0)
                    Me.MinElevation = Math.Min(StageStart.LeftSurface(j).Y, StageStart.RightSurface(0).Y)
                    For i As Integer = 0 To A_Section.GetElementUpperBound()
                        If A_Section.ElementLengths(i) >= Me.MinElevation Then
                            Me.Lux(i) = Math.Max(A_Section.ElementLengths(0) - Me.MinElevation, 0.0)
                            Me.LowerBound(i) = Absr2
                        Else
                            Me.Lux(i) = 0.0
                            Me.LowerBound(i) = 0.0
                        End If
                        Me.Lux(i) = Math.Max(Me.Lux(i), 0.0)
                        Me.LowerBound(i) = Math.Max(Me.LowerBound(i), Absr)
                    Next

                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            ' Same ascending exchange sort, keeping ElementIndices paired with ElevationIndices.
            For i As Integer = 0 To Me.ActiveCount
                For j As Integer = i To Me.ActiveCount
                    If Me.ElevationIndices(i) > Me.ElevationIndices(j) Then
                        Dim a1 As Integer = Me.ElevationIndices(i)
                        Dim b1 As Integer = Me.ElementIndices(i)
                        Me.ElevationIndices(i) = Me.ElevationIndices(j)
                        Me.ElementIndices(i) = Me.ElementIndices(j)
                        Me.ElevationIndices(j) = a1
                        Me.ElementIndices(j) = b1
                    End If
                Next
            Next

            Dim lastStepIndex As Integer = A_Section.bb(A_Step)

            ' Supports below the stage's bb (the excavation node) are dropped; the sorted order lets the
            ' first one found end the list.
            For i As Integer = 0 To Me.ActiveCount
                If Me.ElevationIndices(i) > lastStepIndex Then
                    Me.ActiveCount = i - 1
                    ReDim Preserve Me.ElevationIndices(Me.ActiveCount)
                    ReDim Preserve Me.ElementIndices(Me.ActiveCount)
                    Exit For
                End If
            Next

            ' bb becomes the final entry, ending the last span at the excavation node.
            Me.ActiveCount += 1

            ReDim Preserve Me.ElevationIndices(Me.ActiveCount)

            Me.ElevationIndices(Me.ActiveCount) = A_Section.bb(A_Step)

            Me.MinElevation = Math.Min(StageStart.LeftSurface(StageStart.LeftSurface.GetUpperBound(0)).Y, StageStart.RightSurface(0).Y)

            Try
                m_Dy = A_Section.ElementLengths(0) - A_Section.ElementLengths(Me.ElevationIndices(0))
                Dim k As Integer = 0

                For i As Integer = 0 To A_Section.GetElementUpperBound()
                    ' For example, supports at elements 2 and 5 with bb 8 give three spans.
                    ' Elements 0 to 3 take the top-to-2 span, 4 to 6 the 2-to-5 span, and 7 and 8
                    ' the 5-to-8 span.
                    If i <= A_Section.bb(A_Step) Then
                        Me.Lux(i) = m_Dy
                        Me.LowerBound(i) = Absr

                        ' As in the soldier-pile routine, the appended bb (the excavation node) keeps k in
                        ' range, and the next span takes effect one element late.
                        If i > Me.ElevationIndices(k) And Me.ActiveCount > 0 Then
                            k += 1
                            m_Dy = A_Section.ElementLengths(Me.ElevationIndices(k - 1)) - A_Section.ElementLengths(Me.ElevationIndices(k))
                        End If
                    Else
                        ' Elements below bb carry no span, but they still get Absr as LowerBound.
                        Me.Lux(i) = 0.0
                        Me.LowerBound(i) = Absr
                    End If
                Next
            Catch ex As Exception
                ' On failure, a single span from the top to bb (the excavation node) is used, with Absr2
                ' below it.
                m_Dy = A_Section.ElementLengths(0) - A_Section.ElementLengths(A_Section.bb(A_Step))
                For i As Integer = 0 To A_Section.GetElementUpperBound()
                    If i <= A_Section.bb(A_Step) Then
                        Me.Lux(i) = m_Dy
                        Me.LowerBound(i) = Absr
                    Else
                        Me.Lux(i) = 0.0
                        Me.LowerBound(i) = Absr2
                    End If
                Next
            End Try
        End Sub

        ''' <summary>
        ''' Same collection, sort, cut at bb and span walk as the other two routines. LowerBound is
        ''' the fixed resource value throughout, except below the surface in the no-support branch,
        ''' where it is zero.
        ''' </summary>
        Public Sub SetFromCombinedWall(ByRef A_Section As WallAnalysis3.WallSection, ByRef A_Stages As List(Of SoilReinforcement.Support), ByRef A_WallIndex As Integer, ByRef A_Step As Integer, ByRef A_StageSettings As StageListHelpers.StageSettings)
            Me.Count = A_Section.GetElementUpperBound()
            Erase Me.ElevationIndices
            Erase Me.ElementIndices

            ReDim Me.Lux(Me.Count)
            ReDim Me.LowerBound(Me.Count)
            Dim m_Dy As Double
            Try
                For i As Integer = 0 To A_Stages.Count - 1
                    If (A_Stages(i).IsActive(A_Step) AndAlso (A_Stages(i).WallIndex = A_WallIndex Or A_Stages(i).WallIndexEnd = A_WallIndex)) Then
                        Me.ActiveCount += 1
                        ReDim Preserve Me.ElevationIndices(Me.ActiveCount)
                        ReDim Preserve Me.ElementIndices(Me.ActiveCount)
                        Me.ElevationIndices(Me.ActiveCount) = Find_iAtEL(A_Section, A_Stages(i).Elevation)
                        Me.ElementIndices(Me.ActiveCount) = i
                    End If
                Next
            Catch ex As Exception
                Me.ActiveCount = -1
            End Try

            Try
                ' The no-support case matches the soldier-pile one, with the resource value in
                ' place of Absr. A failure here falls through to a single span down to bb.
                If Me.ActiveCount < 0 Then
                    Dim j As Integer = A_StageSettings.LeftSurface.GetUpperBound(0)
                    Me.MinElevation = Math.Min(A_StageSettings.LeftSurface(j).Y, A_StageSettings.RightSurface(0).Y)
                    For i As Integer = 0 To A_Section.GetElementUpperBound()
                        If A_Section.ElementLengths(i) >= Me.MinElevation Then
                            Me.Lux(i) = Math.Max(A_Section.ElementLengths(0) - Me.MinElevation, 0.0)
                            Me.LowerBound(i) = BinaryResources.GetDouble(241)
                        Else
                            Me.Lux(i) = 0.0
                            Me.LowerBound(i) = 0.0
                        End If
                    Next
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            'Sort the element indices in ascending order
            For i As Integer = 0 To Me.ActiveCount
                For j As Integer = i To Me.ActiveCount
                    If Me.ElevationIndices(i) > Me.ElevationIndices(j) Then
                        Dim m_Temp_At_EL As Integer = Me.ElevationIndices(i)
                        Dim m_Temp_WP_At_EL As Integer = Me.ElementIndices(i)
                        Me.ElevationIndices(i) = Me.ElevationIndices(j)
                        Me.ElementIndices(i) = Me.ElementIndices(j)
                        Me.ElevationIndices(j) = m_Temp_At_EL
                        Me.ElementIndices(j) = m_Temp_WP_At_EL
                    End If
                Next
            Next

            Me.LastIndex = A_Section.bb(A_Step)

            For i As Integer = 0 To Me.ActiveCount
                If Me.ElevationIndices(i) > Me.LastIndex Then
                    Me.ActiveCount = i - 1
                    ReDim Preserve Me.ElevationIndices(Me.ActiveCount)
                    ReDim Preserve Me.ElementIndices(Me.ActiveCount)
                    Exit For
                End If
            Next

            Me.ActiveCount += 1
            ReDim Preserve Me.ElevationIndices(Me.ActiveCount)

            Me.ElevationIndices(Me.ActiveCount) = A_Section.bb(A_Step)

            Me.MinElevation = Math.Min(A_StageSettings.LeftSurface(A_StageSettings.LeftSurface.GetUpperBound(0)).Y, A_StageSettings.RightSurface(0).Y)

            Try
                m_Dy = A_Section.ElementLengths(0) - A_Section.ElementLengths(Me.ElevationIndices(0))
                Dim k As Integer = 0

                For i As Integer = 0 To A_Section.GetElementUpperBound()
                    If i <= A_Section.bb(A_Step) Then
                        ' Only this routine clamps the span at zero inside the walk. The catch
                        ' path below writes the raw gap.
                        Me.Lux(i) = Math.Max(m_Dy, 0.0)
                        Me.LowerBound(i) = BinaryResources.GetDouble(241)
                        If i > Me.ElevationIndices(k) And Me.ActiveCount > 0 Then
                            k += 1
                            m_Dy = A_Section.ElementLengths(Me.ElevationIndices(k - 1)) - A_Section.ElementLengths(Me.ElevationIndices(k))
                        End If
                    Else
                        Me.Lux(i) = 0.0
                        Me.LowerBound(i) = BinaryResources.GetDouble(241)
                    End If
                Next
            Catch ex As Exception
                ' On failure, one span runs from the top to bb, with the resource value as
                ' LowerBound on every element.
                m_Dy = A_Section.ElementLengths(0) - A_Section.ElementLengths(A_Section.bb(A_Step))
                For i As Integer = 0 To A_Section.GetElementUpperBound()
                    If i <= A_Section.bb(A_Step) Then
                        Me.Lux(i) = m_Dy
                        Me.LowerBound(i) = BinaryResources.GetDouble(241)
                    Else
                        Me.Lux(i) = 0.0
                        Me.LowerBound(i) = BinaryResources.GetDouble(241)
                    End If
                Next
            End Try
        End Sub

        ''' <summary>
        ''' Builds the support list from the members attached to a 3D wall segment instead of from
        ''' stage input, then reuses the section-based routines through SetFromWallType.
        ''' </summary>
        Public Sub SetFromWallSegment3D(ByRef A_ProjectProperties As WallAnalysis3.WallSection, ByRef A_StageSettings As StageListHelpers.StageSettings, ByRef A_Step As Integer, ByRef m_Phase As WallModel.WallSegment, ByRef iAtGWT As Integer, ByRef GroupIndex As Integer, ByRef Cns As CountryLookup.ProjectModel, ByRef A_Wall As Wall)

            Dim localStages As New List(Of SoilReinforcement.Support)

            Dim attachedWalers As New List(Of WalerAnalysis.Waler)
            ' Reference node at the section's plan position and top. The waler and slab lookups
            ' take it as their position on the wall.
            Dim n_VNodeEnd1 As New NodeTools.Node(False) With {.X = A_ProjectProperties.X, .Y = A_ProjectProperties.Y, .Z = A_ProjectProperties.Top}

            Dim segmentVertices As New List(Of NodeTools.Node)
            segmentVertices.Add(m_Phase.GetStartVertexDX(Cns.Nodes, Cns.Connectors))
            segmentVertices.Add(m_Phase.GetEndVertexDX(Cns.Nodes, Cns.Connectors))
            ' Plan angle of the segment from its start vertex to its end vertex, used to step
            ' along the wall direction.
            Dim dblPhaseAngle As Double = GeometryHelpers.FindAnglefromX(segmentVertices(0), segmentVertices(1))

            Dim n_EndArea1 As New NodeTools.Node(False) With {.X = n_VNodeEnd1.X, .Y = n_VNodeEnd1.Y, .Z = n_VNodeEnd1.Z}
            Dim n_EndArea2 As New NodeTools.Node(False) With {.X = n_VNodeEnd1.X, .Y = n_VNodeEnd1.Y, .Z = n_VNodeEnd1.Z}

            ' Two copies of the reference node are moved in opposite directions along the segment
            ' by Spacing times a resource factor. They become the two end points passed to the
            ' anchor lookup.
            GeometryHelpers.MoveNode(n_EndArea1, -A_ProjectProperties.Spacing * BinaryResources.GetDouble(17) * Math.Cos(dblPhaseAngle), -A_ProjectProperties.Spacing * BinaryResources.GetDouble(17) * Math.Sin(dblPhaseAngle))
            GeometryHelpers.MoveNode(n_EndArea2, A_ProjectProperties.Spacing * BinaryResources.GetDouble(17) * Math.Cos(dblPhaseAngle), A_ProjectProperties.Spacing * BinaryResources.GetDouble(17) * Math.Sin(dblPhaseAngle))

            ' Lb here is the section length L, and it is passed only to the slab lookup.
            Dim Lb As Double = A_ProjectProperties.L
            attachedWalers = WalerAnalysis.Waler.ReturnMatchingWallSegment(iAtGWT, GroupIndex, Cns.Walers, True, A_Step, m_Phase, Cns, n_VNodeEnd1)

            Dim n_ListOf_iAtGWTi_OnWall As New List(Of Double)
            For Each n_iAtGWTi_OnWall As WalerAnalysis.Waler In attachedWalers

                ' Each support is active only at A_Step, so it passes the activity filter in the
                ' span routines. Waler elevations are also collected for the anchor and slab
                ' lookups.
                Dim tempStageVB_PartInput As New SoilReinforcement.Support
                tempStageVB_PartInput.ResizeStageInput(A_Step)
                tempStageVB_PartInput.IsActive(A_Step) = True
                tempStageVB_PartInput.Elevation = n_iAtGWTi_OnWall.Elevation
                localStages.Add(tempStageVB_PartInput)

                n_ListOf_iAtGWTi_OnWall.Add(n_iAtGWTi_OnWall.Elevation)

            Next

            Dim attachedAnchors As New List(Of AnchorModule2.Anchor)
            attachedAnchors.AddRange(AnchorModule2.Anchor.ReturnListMatchingOnWallSegment(Cns.Anchors, BinaryResources.GetInt(2), "", A_Step, m_Phase, n_EndArea1, n_EndArea2, Cns, True, n_ListOf_iAtGWTi_OnWall))
            For Each n_AnchoredElement As AnchorModule2.Anchor In attachedAnchors

                Dim tempStageVB_Part As New SoilReinforcement.Support
                tempStageVB_Part.ResizeStageInput(A_Step)
                tempStageVB_Part.IsActive(A_Step) = True
                ' An anchor support sits at the anchor's start elevation.
                tempStageVB_Part.Elevation = n_AnchoredElement.GetStartElev(Cns.DesignSections, Cns.Nodes, 0, Cns.Walers, Cns.WallPerimeters, True, Cns)

                localStages.Add(tempStageVB_Part)

            Next

            Dim OncurrentwallsegmentListOfAnchorElements As List(Of SlabHelpers.Slab) = SlabHelpers.Slab.ReturnListOfAttachedSlabsToWallSegment(A_Step, Cns.DesignSectionLinks, n_VNodeEnd1, dblPhaseAngle, Lb, True, n_ListOf_iAtGWTi_OnWall, Cns)

            For Each n_PlusBar As SlabHelpers.Slab In OncurrentwallsegmentListOfAnchorElements

                Dim tempStageVB_Part As New SoilReinforcement.Support
                tempStageVB_Part.ResizeStageInput(A_Step)
                tempStageVB_Part.IsActive(A_Step) = True
                ' A slab support sits at the slab's Z.
                tempStageVB_Part.Elevation = n_PlusBar.Z
                localStages.Add(tempStageVB_Part)

            Next
            ' Wall index 0 is passed for these temporary supports. The span routines sort them by
            ' element index, so the order in which walers, anchors and slabs were added does not
            ' change the spans.
            SetFromWallType(A_ProjectProperties, localStages, 0, A_Step, A_StageSettings, A_Wall)
        End Sub
    End Class

    ''' <summary>
    ''' Value type, so assigning it copies the fields, but Values and Weights stay Nothing until
    ''' assigned and copies share the same array references.
    ''' </summary>
    Public Structure IntersectionSpanResult
        Dim IsValid As Boolean
        Dim Width As Double
        Dim Count As Integer
        Dim StartIndex As Integer
        Dim Length As Double
        Dim Offset As Double
        Dim Spacing As Double
        Dim Values() As Double
        Dim Weights() As Double
        Dim Weight As Double
        Dim Limit As Double
    End Structure

End Module
