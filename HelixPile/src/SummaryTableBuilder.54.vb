' Collects per-element anchor results from a wall's analysis stages into Double arrays for
' statistical summaries, and sets a caption string that names the source of the data. Each
' per-stage function checks that the stage has been computed. When springs or FE are in use, it
' drops elements flagged as yielding and adds their share to the caption; otherwise it takes every
' element's absolute value. The all-stages overloads call the per-stage versions for stages 0
' through GetNumberOfStages and merge the arrays index by index, while the confidence functions
' scan each stage's CI_AnchorStructuralShear for an extreme value. Nothing comes back for an
' uncomputed stage, and for the factor-of-safety sets also when UseConventional is off.
Partial Module SummaryTableBuilder
    Partial Public Class DesignSection
        Public Const ModeNone2 As Int32 = 0
        Public Const AssumedIndex As Int32 = 1


#Region "Shear results"
        ''' <summary>
        ''' Returns the absolute Vmax of each anchor element in stage c2 of the given wall and fills
        ''' WhichText with a caption; wallIndex and c2 are only read, even though they are passed
        ''' ByRef.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsShear(ByRef wallIndex As Int32, ByRef c2 As Int32, ByRef WhichText As String) As Double()
            ' The stage has n+1 elements; this bound is read before the computed check, so the
            ' stage and its AnchorStructuralShear array must exist even when the stage is
            ' uncomputed.
            Dim n As Int32 = Me.Walls(wallIndex).Stages(c2).AnchorStructuralShear.GetUpperBound(0)
            Dim x() As Double
            ' An uncomputed stage gives Nothing, shown with a message box unless SuppressMessages
            ' is set, so every caller must test the result for Nothing.
            If Not Walls(wallIndex).Stages(c2).computation = True Then
                If Not WallDesign.SuppressMessages Then MsgBox("Shear load results requested for anchor elements couldn't be located.", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " - COULD NOT RETRIEVE RESULTS")
                Return Nothing
            Else
                WhichText = "Shear load results for elements for " & Walls(wallIndex).MyWall.Name & ", stage " & c2 & " from wall "
                WhichText = WhichText & "" & Me.ProjectInfo.Material & "" & Me.ProjectInfo.Panel & ""
                Dim MaxSprings As Int32 = -1, noc9 As Int32 = 0
                ' With springs or FE, yielding elements are left out, so the array can be shorter
                ' than n+1 and its indices no longer match element numbers.
                If Me.UseSprings Or Me.UseFE Then
                    If Walls(wallIndex).Stages(c2).computation = True Then
                        For c = 0 To n
                            If Not Stages(c2).AnchorStructuralShear(c).YeldingShear = True Then
                                ' The array grows by one slot per kept element via ReDim Preserve;
                                ' if every element yields, x is never allocated and Nothing is
                                ' returned.
                                MaxSprings += 1 : ReDim Preserve x(MaxSprings)
                                x(MaxSprings) = Math.Abs(Me.Walls(wallIndex).Stages(c2).AnchorStructuralShear(c).Vmax)
                            Else
                                noc9 += 1
                            End If
                        Next
                    End If

                    ' The caption is extended only when at least one element yielded.
                    If noc9 > 0 Then
                        ' The yielding share is noc9 times the GetInt(45) factor divided by the
                        ' n+1 elements, rounded to one decimal; with eight elements (n = 7) and
                        ' two yielding it is Round(2 * factor / 8, 1).
                        WhichText = WhichText & ", yielding elements " & Math.Round(noc9 * BinaryResources.GetInt(45) / (n + 1), 1) & "% of elements"
                    End If
                    Return x
                Else
                    ' Without springs or FE, every element is included, one slot per element
                    ' index, and no yielding note is added.
                    ReDim x(n)
                    For c = 0 To n
                        x(c) = Math.Abs(Me.Walls(wallIndex).Stages(c2).AnchorStructuralShear(c).Vmax)
                    Next
                    Return x
                End If

            End If
        End Function

        ''' <summary>
        ''' Builds one caption for all stages and merges the per-stage arrays for stages 0 through
        ''' GetNumberOfStages, with that count used as an inclusive upper bound.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsShear(ByRef wallIndex As Int32, ByRef WhichText As String) As Double()
            WhichText = "Shear load results for anchor elements for " & Walls(wallIndex).MyWall.Name & " from wall "
            Dim dostages As Int32
            WhichText &= "" & Me.ProjectInfo.Material & "" & Me.ProjectInfo.Panel & " for all stages combined"

            Dim x() As Double, stagebased As String = ""

            dostages = Me.GetNumberOfStages

            For c2 = 0 To dostages
                ' stagebased only receives the per-stage caption and is then discarded; each
                ' uncomputed stage can still raise its own message box.
                Dim y() As Double = ReturnWallStatisticalResultsShear(wallIndex, c2, stagebased)
                If Not y Is Nothing Then
                    Dim high1 As Int32 = -1
                    If Not x Is Nothing Then
                        high1 = x.GetUpperBound(0)
                    End If
                    Dim high2 As Int32 = y.GetUpperBound(0)
                    ' The merged array is resized to the longer of the current and new arrays, so
                    ' its final length is that of the longest stage array seen.
                    ReDim Preserve x(Math.Max(high1, high2))
                    For ck = 0 To high2
                        ' Values are copied over, not appended: stages with 5 and then 3 values
                        ' give 5 slots, whose first 3 hold the later stage's values and whose last
                        ' 2 keep the earlier stage's.
                        x(ck) = y(ck)
                    Next
                End If
            Next

            ' Nothing when no stage produced data.
            Return x

        End Function

        ''' <summary>
        ''' Largest absolute confidence-interval Vmax across all stages; because the scan starts
        ''' from the GetDouble(8) value, the result is never below that value.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsShearConfidenceMax(ByRef wallIndex As Int32) As Double
            Dim x As Double = BinaryResources.GetDouble(8)
            For c2 = 0 To Me.GetNumberOfStages
                x = Math.Max(Math.Abs(Me.Walls(wallIndex).Stages(c2).CI_AnchorStructuralShear.Vmax), x)
            Next

            Return x
        End Function
#End Region

#Region "Displacement capture functions"
        ''' <summary>
        ''' Per-stage displacement: each element's value is the larger of its absolute Dmax and
        ''' absolute dx, taken from the stage selected by CurrentStage.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsDX(ByRef wallIndex As Int32, ByRef c2 As Int32, ByRef WhichText As String) As Double()
            'DX
            Dim x() As Double
            If Not Walls(wallIndex).Stages(CurrentStage).computation = True Then
                If Not WallDesign.SuppressMessages Then MsgBox("Displacement results requested for tieback elements couldn't be located.", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " - COULD NOT RETRIEVE RESULTS")
                Return Nothing
            Else
                WhichText = "Displacement results for tieback elements for " & Walls(wallIndex).MyWall.Name & ", stage " & Me.CurrentStage & " from wall "
                WhichText = WhichText & "" & Me.ProjectInfo.Finish & ""
                Dim n As Int32 = Me.Walls(wallIndex).Stages(CurrentStage).AnchorStructuralShear.GetUpperBound(0)
                Dim z As Int32
                Dim MaxSprings As Int32 = -1, noc9 As Int32 = 0
                ' Same split as the shear results: with springs or FE, yielding elements are
                ' skipped and counted, otherwise all elements are kept.
                If Me.UseSprings Or Me.UseFE Then
                    z = CurrentStage
                    If Walls(wallIndex).Stages(CurrentStage).computation = True Then

                        For c = 0 To n
                            If Not Stages(z).AnchorStructuralShear(c).YeldingShear = True Then
                                MaxSprings += 1 : ReDim Preserve x(MaxSprings)
                                ' For example, Dmax = -4.2 and dx = 3.1 give 4.2.
                                x(MaxSprings) = Math.Max(Math.Abs(Me.Walls(wallIndex).Stages(z).AnchorStructuralShear(c).Dmax), Math.Abs(Me.Walls(wallIndex).Stages(z).AnchorStructuralShear(c).dx))
                            Else
                                noc9 += 1
                            End If
                        Next
                    End If

                    If noc9 > 0 Then
                        ' Same yielding-share caption as the shear results, with noc9 counted over
                        ' the n+1 elements of this stage.
                        WhichText = WhichText & ", yielding elements " & Math.Round(noc9 * BinaryResources.GetInt(45) / (n + 1), 1) & "% of elements"
                    End If
                    Return x
                Else
                    z = CurrentStage
                    ReDim x(n)
                    For c = 0 To n
                        x(c) = Math.Max(Math.Abs(Me.Walls(wallIndex).Stages(z).AnchorStructuralShear(c).Dmax), Math.Abs(Me.Walls(wallIndex).Stages(z).AnchorStructuralShear(c).dx))
                    Next
                    Return x
                End If


            End If
        End Function
        ''' <summary>
        ''' All-stages displacement merge, built the same way as the all-stages shear merge.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsDX(ByRef wallIndex As Int32, ByRef WhichText As String) As Double()
            'DX

            WhichText = "Displacement results for tieback elements for " & Walls(wallIndex).MyWall.Name & " from wall "
            WhichText &= "" & Me.ProjectInfo.Finish & " for all stages combined"

            Dim x() As Double, stagebased As String = ""
            For c2 = 0 To Me.GetNumberOfStages

                Dim gh() As Double = ReturnWallStatisticalResultsDX(wallIndex, c2, stagebased)
                If Not gh Is Nothing Then
                    Dim high1 As Int32 = -1
                    If Not x Is Nothing Then
                        high1 = x.GetUpperBound(0)
                    End If
                    Dim high2 As Int32 = gh.GetUpperBound(0)
                    ReDim Preserve x(Math.Max(high1, high2))
                    For ck = 0 To high2
                        ' Copies by index, so a later stage overwrites earlier stages at the same
                        ' positions; Abs leaves the already non-negative values unchanged.
                        x(ck) = Math.Abs(gh(ck))
                    Next
                End If

            Next
            Return x
        End Function

        ''' <summary>
        ''' Takes the maximum across all stages of both the absolute CI Dmax and the absolute CI dx,
        ''' starting from the GetDouble(8) value.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsDXConfidenceMax(ByRef wallIndex As Int32) As Double
            Dim x As Double = BinaryResources.GetDouble(8)
            For c2 = 0 To Me.GetNumberOfStages
                x = Math.Max(Math.Abs(Me.Walls(wallIndex).Stages(c2).CI_AnchorStructuralShear.Dmax), x)
                x = Math.Max(Math.Abs(Me.Walls(wallIndex).Stages(c2).CI_AnchorStructuralShear.dx), x)
            Next

            Return x
        End Function

#End Region

#Region "Factor of Safety Rotation about Wall"
        ''' <summary>
        ''' Per-stage absolute FSrotation for each element; returns Nothing when the stage is
        ''' uncomputed or when UseConventional is False.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsFSrotation(ByRef wallIndex As Int32, ByRef iStageID As Int32, ByRef WhichText As String) As Double()
            'FOS
            Dim n As Int32 = Me.Walls(wallIndex).Stages(iStageID).AnchorStructuralShear.GetUpperBound(0)
            Dim x() As Double
            If Not Walls(wallIndex).Stages(iStageID).computation = True Then
                If Not WallDesign.SuppressMessages Then MsgBox("Factor of Safety Rotation results requested for anchor elements couldn't be located.", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " - COULD NOT RETRIEVE RESULTS")
                Return Nothing
            Else
                WhichText = "Factor of Safety Rotation results for anchor elements for " & Walls(wallIndex).MyWall.Name & ", stage " & iStageID & " from wall "
                ' This test runs after WhichText is set, so the caller still gets a stage caption
                ' even when no data is returned.
                If Not Me.UseConventional Then
                    Return Nothing

                End If

                Dim MaxSprings As Int32 = -1, noc9 As Int32 = 0
                If Me.UseSprings Or Me.UseFE Then
                    If Walls(wallIndex).Stages(iStageID).computation = True Then

                        For c = 0 To n
                            If Not Stages(iStageID).AnchorStructuralShear(c).YeldingShear = True Then
                                MaxSprings += 1 : ReDim Preserve x(MaxSprings)
                                x(MaxSprings) = Math.Abs(Me.Walls(wallIndex).Stages(iStageID).AnchorStructuralShear(c).FSrotation)
                            Else
                                noc9 += 1
                            End If
                        Next
                    End If

                    If noc9 > 0 Then
                        ' The yielding share uses the same formula as the shear and displacement
                        ' results.
                        WhichText = WhichText & ", yielding elements " & Math.Round(noc9 * BinaryResources.GetInt(45) / (n + 1), 1) & "% of elements"
                    End If
                    Return x
                Else
                    ' Without springs or FE, the array holds one FSrotation value per element
                    ' index.
                    ReDim x(n)
                    For c = 0 To n
                        x(c) = Math.Abs(Me.Walls(wallIndex).Stages(iStageID).AnchorStructuralShear(c).FSrotation)
                    Next
                    Return x
                End If
            End If
        End Function
#End Region


#Region "Factor of Safety embedment length"
        ''' <summary>
        ''' Per-stage absolute FS_Embed for each element; follows the same computed, UseConventional
        ''' and yielding rules as the FSrotation results.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsFSembed(ByRef wallIndex As Int32, ByRef c2 As Int32, ByRef WhichText As String) As Double()
            'FOS
            Dim n As Int32 = Me.Walls(wallIndex).Stages(c2).AnchorStructuralShear.GetUpperBound(0)
            Dim x() As Double
            If Not Walls(wallIndex).Stages(c2).computation = True Then
                If Not WallDesign.SuppressMessages Then MsgBox("Factor of Safety embedment length results requested for anchor elements couldn't be located.", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " - COULD NOT RETRIEVE RESULTS")
                Return Nothing
            Else
                WhichText = "Factor of Safety embedment length results for anchor elements for " & Walls(wallIndex).MyWall.Name & ", stage " & c2 & " from wall "

                ' Returns Nothing here whenever UseConventional is off, even when the stage is
                ' computed.
                If Not Me.UseConventional Then
                    Return Nothing

                End If
                Dim MaxSprings As Int32 = -1, noc9 As Int32 = 0
                If Me.UseSprings Or Me.UseFE Then
                    If Walls(wallIndex).Stages(c2).computation = True Then
                        For c = 0 To n

                            If Not Stages(c2).AnchorStructuralShear(c).YeldingShear = True Then
                                MaxSprings += 1 : ReDim Preserve x(MaxSprings)
                                x(MaxSprings) = Math.Abs(Me.Walls(wallIndex).Stages(c2).AnchorStructuralShear(c).FS_Embed)
                            Else
                                noc9 += 1
                            End If
                        Next
                    End If

                    If noc9 > 0 Then
                        ' Yielding share of this stage's elements, computed the same way as the
                        ' other result sets.
                        WhichText = WhichText & ", yielding elements " & Math.Round(noc9 * BinaryResources.GetInt(45) / (n + 1), 1) & "% of elements"
                    End If

                    Return x
                Else
                    ReDim x(n)
                    For c = 0 To n
                        x(c) = Math.Abs(Me.Walls(wallIndex).Stages(c2).AnchorStructuralShear(c).FS_Embed)
                    Next
                    Return x
                End If
            End If
        End Function
        ''' <summary>
        ''' All-stages FS_Embed merge; because each per-stage call returns Nothing when
        ''' UseConventional is off, the whole result is Nothing in that case.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsFSembed(ByRef wallIndex As Int32, ByRef WhichText As String) As Double()
            'FOS
            WhichText = "Factor of Safety embedment length results for anchor elements for " & Walls(wallIndex).MyWall.Name & " for abandonment check"
            ' vbNewLine puts the project finish and the all-stages note on a second caption line.
            WhichText &= " from wall " & vbNewLine & "" & Me.ProjectInfo.Finish & " for all stages combined"

            Dim x() As Double, StagesUsed As Int32, stagebased As String = ""
            StagesUsed = Me.GetNumberOfStages
            For c2 = 0 To StagesUsed

                ' Uncomputed stages return Nothing and are skipped; the other stages are merged
                ' index by index, with later stages overwriting earlier ones.
                Dim gh() As Double = ReturnWallStatisticalResultsFSembed(wallIndex, c2, stagebased)
                If Not gh Is Nothing Then
                    Dim high1 As Int32 = -1
                    If Not x Is Nothing Then
                        high1 = x.GetUpperBound(0)
                    End If
                    Dim high2 As Int32 = gh.GetUpperBound(0)
                    ReDim Preserve x(Math.Max(high1, high2))
                    For ck = 0 To high2
                        x(ck) = Math.Abs(gh(ck))
                    Next
                End If
            Next

            Return x
        End Function

        ''' <summary>
        ''' Smallest confidence-interval FS_Embed across all stages, using GetDouble(236) as the
        ''' starting value for the minimum.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsFSEmbedConfidenceMin(ByRef wallIndex As Int32) As Double
            Dim x As Double = BinaryResources.GetDouble(236)
            For c2 = 0 To Me.GetNumberOfStages
                ' Only stage values above the GetDouble(8) value take part, so stages at or below
                ' it do not affect the minimum.
                If Me.Walls(wallIndex).Stages(c2).CI_AnchorStructuralShear.FS_Embed > BinaryResources.GetDouble(8) Then
                    x = Math.Min(Me.Walls(wallIndex).Stages(c2).CI_AnchorStructuralShear.FS_Embed, x)
                End If
            Next
            ' If x still equals the starting value, as happens when no stage qualified, the result
            ' falls back to the GetDouble(8) value.
            If x = BinaryResources.GetDouble(236) Then x = BinaryResources.GetDouble(8)
            Return x
        End Function


#End Region

#Region "Factor of Safety passive pressure check"
        ''' <summary>
        ''' Per-stage absolute FSPasSheet for each element; returns Nothing when the stage is
        ''' uncomputed or when UseConventional is False.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsFSpassive(ByRef wallIndex As Int32, ByRef c2 As Int32, ByRef WhichText As String) As Double()
            'FOS
            Dim n As Int32 = Me.Walls(wallIndex).Stages(c2).AnchorStructuralShear.GetUpperBound(0)
            Dim x() As Double
            If Not Walls(wallIndex).Stages(c2).computation = True Then
                If Not WallDesign.SuppressMessages Then MsgBox("Factor of Safety passive pressure check results requested for anchor elements couldn't be located.", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " - COULD NOT RETRIEVE RESULTS")
                Return Nothing
            Else
                WhichText = "Factor of Safety passive pressure check results for anchor elements for " & Walls(wallIndex).MyWall.Name & ", stage " & c2 & " from wall "

                ' As with the other factor-of-safety sets, the caption is already set when this
                ' early return happens.
                If Not Me.UseConventional Then
                    Return Nothing

                End If

                Dim MaxSprings As Int32 = -1, noc9 As Int32 = 0
                If Me.UseSprings Or Me.UseFE Then
                    If Walls(wallIndex).Stages(c2).computation = True Then
                        For c = 0 To n
                            ' Elements flagged YeldingShear are counted rather than stored, so the
                            ' returned array holds only non-yielding elements.
                            If Not Stages(c2).AnchorStructuralShear(c).YeldingShear = True Then
                                MaxSprings += 1 : ReDim Preserve x(MaxSprings)
                                x(MaxSprings) = Math.Abs(Me.Walls(wallIndex).Stages(c2).AnchorStructuralShear(c).FSPasSheet)
                            Else
                                noc9 += 1
                            End If
                        Next
                    End If

                    If noc9 > 0 Then
                        ' Appends the yielding share, rounded to one decimal, to the stage
                        ' caption.
                        WhichText = WhichText & ", yielding elements " & Math.Round(noc9 * BinaryResources.GetInt(45) / (n + 1), 1) & "% of elements"
                    End If
                    Return x
                Else
                    ' Without springs or FE, every element is kept at its own index.
                    ReDim x(n)
                    For c = 0 To n
                        x(c) = Math.Abs(Me.Walls(wallIndex).Stages(c2).AnchorStructuralShear(c).FSPasSheet)
                    Next
                    Return x
                End If
            End If
        End Function

#End Region

    End Class

End Module
