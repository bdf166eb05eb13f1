Partial Module SummaryTableBuilder

#Region "Members for DesignSection"



    Partial Public Class DesignSection

        ''' <summary>
        ''' Checks, for stage 0 only, that the last point of the left surface and the first point of
        ''' the right surface share one Y, and lets the user choose which value to keep. It returns
        ''' a log of the accepted choices; the string stays empty when UseSprings is False or the
        ''' levels already match.
        ''' </summary>
        Public Function ExamineDSnlSameSurfaceZeroStage() As String

            ExamineDSnlSameSurfaceZeroStage = ""
            Dim msg As String = ""
            If UseSprings Then
                Dim k As Integer = Walls(0).Stages(0).LeftSurface.GetUpperBound(0)
                ' The test is exact, so even a tiny difference prompts the user; because the
                ' message rounds to 3 decimals, 4.0001 against 4.0 shows as "4<>4".
                If Walls(0).Stages(0).LeftSurface(k).Y <> Walls(0).Stages(0).RightSurface(0).Y Then
                    ExamineDSnlSameSurfaceZeroStage &= "" & vbCrLf
                    msg = "Stages 0 do not have the same surface:" & Math.Round(Walls(0).Stages(0).LeftSurface(k).Y, 3) & "<>" & Math.Round(Walls(0).Stages(0).RightSurface(0).Y, 3)
                    ' Yes copies the left level onto the right surface, No copies the right level
                    ' onto the left, and Cancel changes nothing and adds only the blank line.
                    Select Case MsgBox(ExamineDSnlSameSurfaceZeroStage & msg, MsgBoxStyle.YesNoCancel, "DSnl Stages 0 are checked")
                        Case MsgBoxResult.Yes
                            Walls(0).Stages(0).RightSurface(0).Y = Walls(0).Stages(0).LeftSurface(k).Y
                            ExamineDSnlSameSurfaceZeroStage &= "Upper link coordinate Y accepted : " & Math.Round(Walls(0).Stages(0).LeftSurface(k).Y, 3) & " m" & vbCrLf
                        Case MsgBoxResult.No
                            Walls(0).Stages(0).LeftSurface(k).Y = Walls(0).Stages(0).RightSurface(0).Y
                            ExamineDSnlSameSurfaceZeroStage &= "Down link coordinate Y accepted : " & Math.Round(Walls(0).Stages(0).RightSurface(0).Y, 3) & " m" & vbCrLf
                    End Select
                End If

                ' Wall 1 gets the same check and prompt, and it is reached only when UseSprings is
                ' also set.
                If UseRightWall Then
                    If Walls(1).Stages(0).LeftSurface(k).Y <> Walls(1).Stages(0).RightSurface(0).Y Then
                        ExamineDSnlSameSurfaceZeroStage &= "" & vbCrLf
                        msg = "Stages 0 do not have the same surface:" & Math.Round(Walls(1).Stages(0).LeftSurface(k).Y, 3) & "<>" & Math.Round(Walls(1).Stages(0).RightSurface(0).Y, 3)
                        Select Case MsgBox(ExamineDSnlSameSurfaceZeroStage & msg, MsgBoxStyle.YesNoCancel, "DSnl Stages 0 are checked")
                            Case MsgBoxResult.Yes
                                Walls(1).Stages(0).RightSurface(0).Y = Walls(1).Stages(0).LeftSurface(k).Y
                                ExamineDSnlSameSurfaceZeroStage &= "Wall Upper link coordinate Y accepted : " & Math.Round(Walls(1).Stages(0).LeftSurface(k).Y, 3) & " m" & vbCrLf
                            Case MsgBoxResult.No
                                Walls(1).Stages(0).LeftSurface(k).Y = Walls(1).Stages(0).RightSurface(0).Y
                                ExamineDSnlSameSurfaceZeroStage &= "Wall Lower link coordinate Y accepted : " & Math.Round(Walls(1).Stages(0).RightSurface(0).Y, 3) & " m" & vbCrLf
                        End Select
                    End If
                End If
            End If


        End Function

        ''' <summary>
        ''' It removes the stages of the walls above the number of stages.
        ''' </summary>
        ''' <returns>A warning or message string</returns>
        Public Function Examine2ndStageNumberOfStages() As String

            Examine2ndStageNumberOfStages = ""

            ' Any exception ends the pass silently, and the messages gathered so far are returned.
            Try
                If GetNumberOfWalls() > 0 Then
                    ' Walls are visited from index 1 upward, so wall 0 is never trimmed here.
                    For i As Integer = 1 To GetNumberOfWalls()

                        If GetNumberOfStages() < Walls(i).Stages.Count - 1 Then
                            Dim GG As Integer = GetNumberOfStages()
                            Examine2ndStageNumberOfStages &= "The stages of the wall " & i & " were adjusted to the stages of the anchoring." & vbCrLf
                            ' The removed range ends one short of the list end, so the last stage
                            ' survives. With 6 stages and GG 3, indices 3 and 4 are removed and
                            ' the list keeps 0, 1, 2 and 5, four entries.
                            Walls(i).Stages.RemoveRange(GG, Walls(i).Stages.Count - 1 - GG)
                        End If

                    Next
                End If
            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' Grows Stage so its upper bound reaches nSt, filling new slots with the old last value,
        ''' and returns msg plus a note. When the array is already long enough, the function returns
        ''' Nothing and leaves Stage unchanged.
        ''' </summary>
        Public Function ExamineStagesN(ByRef nSt As Integer, ByRef Stage() As Double, ByRef msg As String) As String


            If Not Stage Is Nothing Then
                Dim k = Stage.GetUpperBound(0)
                If k < nSt Then
                    ReDim Preserve Stage(nSt)
                    ' The loop starts at k, so it rewrites the last value with itself before
                    ' copying it into each new slot; with upper bound 2 and nSt 5, slots 3 to 5
                    ' take Stage(2).
                    For i As Integer = k To nSt
                        Stage(i) = Stage(k)
                    Next
                    ExamineStagesN = msg & "the increased number of Stage" & "(" & k & ") has increased to " & nSt & vbCrLf
                End If
            Else
                ' A Nothing array becomes nSt + 1 default entries, so no value is copied.
                ReDim Preserve Stage(nSt)
                ExamineStagesN = msg & "the increased number of Count" & "(" & nSt
            End If

        End Function

        ''' <summary>
        ''' Same steps as the Double overload, for Boolean arrays.
        ''' </summary>
        Public Function ExamineStagesN(ByRef nSt As Integer, ByRef Stage() As Boolean, ByRef msg As String) As String


            If Not Stage Is Nothing Then
                Dim k = Stage.GetUpperBound(0)
                If k < nSt Then
                    ReDim Preserve Stage(nSt)
                    For i As Integer = k To nSt
                        Stage(i) = Stage(k)
                    Next
                    ExamineStagesN = msg & "the increased number of Stage" & "(" & k & ") has increased to " & nSt & vbCrLf
                End If
            Else
                ReDim Preserve Stage(nSt)
                ExamineStagesN = msg & "the increased number of Count" & "(" & nSt
            End If

        End Function

        ''' <summary>
        ''' Same steps as the Double overload, for Integer arrays.
        ''' </summary>
        Public Function ExamineStagesN(ByRef nSt As Integer, ByRef Stage() As Integer, ByRef msg As String) As String


            If Not Stage Is Nothing Then
                Dim k = Stage.GetUpperBound(0)
                If k < nSt Then
                    ReDim Preserve Stage(nSt)
                    For i As Integer = k To nSt
                        Stage(i) = Stage(k)
                    Next
                    ExamineStagesN = msg & "the increased number of Stage" & "(" & k & ") has increased to " & nSt & vbCrLf
                End If
            Else
                ReDim Preserve Stage(nSt)
                ExamineStagesN = msg & "the increased number of Count" & "(" & nSt
            End If

        End Function


        ''' <summary>
        ''' Report-only form of ExamineDSnlSameSurfaceZeroStage, which changes no surface. msg is
        ''' cleared first, and the result is True unless a mismatch is found, so with UseSprings
        ''' False it returns True and an empty msg.
        ''' </summary>
        Public Function ExamineSameSurfaceZeroStage(ByRef msg As String) As Boolean

            ExamineSameSurfaceZeroStage = True
            msg = ""
            If UseSprings Then
                Dim k As Integer = Walls(0).Stages(0).LeftSurface.GetUpperBound(0)
                If Walls(0).Stages(0).LeftSurface(k).Y <> Walls(0).Stages(0).RightSurface(0).Y Then
                    msg &= "Stages 0 do not have the same surface!" & vbCrLf
                    ExamineSameSurfaceZeroStage = False
                End If
                If UseRightWall Then
                    ' k is recomputed from wall 1's own left surface instead of reusing wall 0's
                    ' bound.
                    k = Walls(1).Stages(0).LeftSurface.GetUpperBound(0)
                    If Walls(1).Stages(0).LeftSurface(k).Y <> Walls(1).Stages(0).RightSurface(0).Y Then
                        ' Both walls add the same text, so two mismatches give two identical
                        ' lines.
                        msg &= "Stages 0 do not have the same surface!" & vbCrLf
                        ExamineSameSurfaceZeroStage = False
                    End If
                End If
            End If

        End Function

    End Class
#End Region

End Module
