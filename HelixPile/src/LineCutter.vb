''' <summary>
''' Cuts straight segments against axis-aligned boxes and returns the pieces left outside them.
''' CutLineFromHorizontalBlock handles one box, returning the segment unchanged, trimmed, split in
''' two or removed. CutLineFromHorizontalBlocks applies that box by box to every surviving piece.
''' ClipBox holds the box edges, and ConvertFromOBJ turns a list of objects into boxes.
''' </summary>
Friend Module LineCutter

    ''' <summary>
    ''' A segment from (X1, Y1) to (X2, Y2). Every cut works on clones, so the segment it is called
    ''' on is never changed.
    ''' </summary>
    Public Class CutLine
        Public X1 As Double
        Public Y1 As Double
        Public X2 As Double
        Public Y2 As Double

        Public Sub New()


        End Sub
        ''' <summary>
        ''' Returns a new list; when blocks is Nothing or empty, the list holds one copy of this
        ''' segment.
        ''' </summary>
        Public Function CutLineFromHorizontalBlocks(ByRef blocks As List(Of ClipBox)) As List(Of CutLine)

            Dim lines0 As New List(Of CutLine)
            lines0.Add(Clone())
            Dim out As List(Of CutLine)

            If blocks Is Nothing Then
                out = lines0
                Return out
            End If
            If blocks.Count = 0 Then
                out = lines0
                Return out
            End If

            ' Each box is applied to all the pieces left by the earlier boxes.
            For blockIndex As Integer = 0 To blocks.Count - 1
' Restarting is needed because the For bound is fixed on entry and indices shift after RemoveAt.
' The scan starts again at the first piece for the same box, so pieces appended by a split are
' also cut by that box.
restartLines:
                For ui As Integer = 0 To lines0.Count - 1
                    Dim cutLineOut As New List(Of CutLine)
                    cutLineOut = lines0(ui).CutLineFromHorizontalBlock(blocks(blockIndex))
                    If cutLineOut.Count = 0 Then
                        lines0.RemoveAt(ui)
                        GoTo restartLines
                    End If

                    If cutLineOut.Count = 1 Then
                        lines0(ui) = cutLineOut(0).Clone
                    Else
                        lines0.RemoveAt(ui)
                        lines0.AddRange(cutLineOut)
                        GoTo restartLines
                    End If
                Next

            Next

            out = lines0
            Return out

        End Function
        Public Function Clone() As CutLine
            Dim copy As New CutLine
            copy.X1 = Me.X1
            copy.X2 = Me.X2
            copy.Y1 = Me.Y1
            copy.Y2 = Me.Y2
            Return copy
        End Function

        ''' <summary>
        ''' A vertical segment is affected only when its X lies strictly between Left and Right; any
        ''' other segment only when its whole Y range lies within Bottom to Top. A segment lying
        ''' wholly inside the box is removed and an empty list returned.
        ''' </summary>
        Public Function CutLineFromHorizontalBlock(ByRef rect As ClipBox) As List(Of CutLine)

            Dim OutLines_0 As New List(Of CutLine)
            OutLines_0.Add(Clone)

            Dim out As List(Of CutLine)
            If Me.X1 = Me.X2 Then

                If Math.Min(X1, X2) <= rect.Left Then
                    out = OutLines_0
                    Return out
                End If
                If Math.Max(X1, X2) >= rect.Right Then
                    out = OutLines_0
                    Return out
                End If
                If Math.Max(Y1, Y2) <= rect.Bottom Then
                    out = OutLines_0
                    Return out
                End If
                If Math.Min(Y1, Y2) >= rect.Top Then
                    out = OutLines_0
                    Return out
                End If
                If Math.Max(Y1, Y2) <= rect.Top = True And Math.Min(Y1, Y2) >= rect.Bottom = True Then

                    OutLines_0.RemoveAt(0)
                    out = OutLines_0
                    Return out
                End If

            Else

                If Math.Min(X1, X2) > rect.Right Then
                    out = OutLines_0
                    Return out
                End If
                If Math.Max(X1, X2) < rect.Left Then
                    out = OutLines_0
                    Return out
                End If
                If Math.Max(Y1, Y2) > rect.Top Then
                    out = OutLines_0
                    Return out
                End If
                If Math.Min(Y1, Y2) < rect.Bottom Then
                    out = OutLines_0
                    Return out
                End If

                If Math.Min(X1, X2) >= rect.Left = True And Math.Max(X1, X2) <= rect.Right = True Then
                    OutLines_0.RemoveAt(0)
                    out = OutLines_0
                    Return out
                End If

            End If


            ' Only Y coordinates change in these branches, so both ends keep their X. Example: for
            ' a vertical segment at X = 5 and a box 0..10 by 2..8, Y 12 to 0 splits into 12..8 and
            ' 2..0, Y 10 to 4 trims to 10..8, and Y 5 to 0 trims to 2..0.
            If Y1 > Y2 Then
                If Y1 > rect.Top And Y2 < rect.Bottom Then

                    OutLines_0(0).Y2 = rect.Top
                    OutLines_0.Add(Clone)

                    OutLines_0(1).Y1 = rect.Bottom
                    OutLines_0(1).Y2 = Y2

                    out = OutLines_0
                    Return out
                End If

                If Y1 <= rect.Top = True And Y1 > rect.Bottom = True Then
                    OutLines_0(0).Y1 = rect.Bottom
                Else
                    OutLines_0(0).Y2 = rect.Top
                End If

            ElseIf Y1 < Y2 Then
                ' Ascending segments are cut the same way with the ends swapped; in the same box,
                ' Y 0 to 12 becomes 8..12 and 0..2.
                If Y2 > rect.Top And Y1 < rect.Bottom Then
                    OutLines_0(0).Y1 = rect.Top
                    OutLines_0.Add(Clone)

                    OutLines_0(1).Y2 = rect.Bottom
                    OutLines_0(1).Y1 = Y1
                    out = OutLines_0
                    Return out
                End If

                If Y2 <= rect.Top = True And Y2 > rect.Bottom = True Then
                    OutLines_0(0).Y2 = rect.Bottom
                Else
                    OutLines_0(0).Y1 = rect.Top
                End If

            Else

                ' Horizontal segments inside the box's Y band are cut along X. With Left 0 and
                ' Right 10, X −5 to 15 splits into −5..0 and 10..15, −5 to 4 becomes −5..0, and 3
                ' to 15 becomes 10..15.
                If X1 < rect.Left And X2 > rect.Right Then
                    OutLines_0(0).X2 = rect.Left
                    OutLines_0.Add(Clone)

                    OutLines_0(1).X1 = rect.Right
                    OutLines_0(1).X2 = X2

                    out = OutLines_0
                    Return out
                End If

                If X1 < rect.Left And X2 >= rect.Left = True Then
                    OutLines_0(0).X2 = rect.Left
                Else
                    OutLines_0(0).X1 = rect.Right
                End If

            End If

            out = OutLines_0
            Return out

        End Function

    End Class

    ''' <summary>
    ''' The cutting tests treat Top as the larger Y and Bottom as the smaller.
    ''' </summary>
    Public Class ClipBox

        Public Left As Double
        Public Right As Double
        Public Top As Double
        Public Bottom As Double


        ''' <summary>
        ''' Returns Nothing when objects is Nothing, and otherwise a new list with each item
        ''' converted to ClipBox, so every item must be a ClipBox. An empty input gives an empty
        ''' list.
        ''' </summary>
        Public Shared Function ConvertFromOBJ(ByRef objects As List(Of Object)) As List(Of ClipBox)

            If objects Is Nothing Then
                ConvertFromOBJ = Nothing
                Exit Function
            End If


            Dim boxes As New List(Of ClipBox)
            For i As Integer = 0 To objects.Count - 1
                boxes.Add(objects.Item(i))
            Next
            ConvertFromOBJ = boxes

        End Function


    End Class

End Module
