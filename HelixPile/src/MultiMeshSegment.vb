' Keeps four public lists of mesh segments (top, bottom, right and left) that the Add methods
' append to. EliminateDegeneracies tests a given segment against the active entries of all four
' lists through SegmentsIntersecting. On the matching result codes it deactivates the hit entry
' and inserts, ahead of it, two pieces split at the given segment's start or end node.
' ClearDeactiveSegments then removes deactivated entries, but only from the left list. dotProduct
' and cross2D are helpers on two-component vectors.
Partial Public Class MultiMeshSegment
    Public Topsegments As New List(Of MeshSegment)
    Public Bottomsegments As New List(Of MeshSegment)
    Public rightsegments As New List(Of MeshSegment)
    Public leftsegments As New List(Of MeshSegment)

    '************************ AddSegment  **********************************************
    '*     Aggiunta bisezione al vettore delle bisezioni create                                  *
    '***********************************************************************************
    Sub AddTopSegment(ByVal segment As Object)
        Topsegments.Add(segment)
    End Sub
    Sub AddleftSegment(ByVal segment As Object)
        leftsegments.Add(segment)
    End Sub
    Sub AddrightSegment(ByVal segment As Object)
        rightsegments.Add(segment)
    End Sub
    Sub AddbottomSegment(ByVal segment As Object)
        Bottomsegments.Add(segment)
    End Sub
    ''' <summary>
    ''' Each of the four blocks below runs the same split procedure on its own list, one list after
    ''' another, against the same seg.
    ''' </summary>
    Sub EliminateDegeneracies(seg As MeshSegment)
        For count = 0 To Topsegments.Count - 1
            If Topsegments(count).Active = True Then
                Dim inters As Object = SegmentsIntersecting(seg, Topsegments(count))
                ' Only elements 0 and 3 of the SegmentsIntersecting result are read; the code acts
                ' only when element 0 is 3 and element 3 is 1 or 3.
                If inters(0) = 3 Then
                    ' Example: entry A→B, with seg starting at P. After the first insert the list
                    ' holds [P→B, A→B (inactive)]; after the second it holds [A→P, P→B, A→B]. At
                    ' that point count+1 names the original, because the first insert shifted it.
                    If inters(3) = 1 Then
                        Topsegments(count).Active = False
                        Topsegments.Insert(count, New MeshSegment(seg.StartNode, Topsegments(count).EndNode))
                        Topsegments.Insert(count, New MeshSegment(Topsegments(count + 1).StartNode, seg.StartNode))
                    Else
                        ' The same split, made at seg.EndNode instead of seg.StartNode.
                        If inters(3) = 3 Then
                            Topsegments(count).Active = False
                            Topsegments.Insert(count, New MeshSegment(seg.EndNode, Topsegments(count).EndNode))
                            Topsegments.Insert(count, New MeshSegment(Topsegments(count + 1).StartNode, seg.EndNode))
                        End If
                    End If
                End If
            End If
        Next

        ' Same split procedure applied to the left list.
        For count = 0 To leftsegments.Count - 1
            If leftsegments(count).Active = True Then
                Dim inters As Object = SegmentsIntersecting(seg, leftsegments(count))
                If inters(0) = 3 Then
                    If inters(3) = 1 Then
                        leftsegments(count).Active = False
                        leftsegments.Insert(count, New MeshSegment(seg.StartNode, leftsegments(count).EndNode))
                        leftsegments.Insert(count, New MeshSegment(leftsegments(count + 1).StartNode, seg.StartNode))
                    Else
                        If inters(3) = 3 Then
                            leftsegments(count).Active = False
                            leftsegments.Insert(count, New MeshSegment(seg.EndNode, leftsegments(count).EndNode))
                            leftsegments.Insert(count, New MeshSegment(leftsegments(count + 1).StartNode, seg.EndNode))
                        End If
                    End If
                End If
            End If
        Next

        ' Same split procedure applied to the right list.
        For count = 0 To rightsegments.Count - 1
            If rightsegments(count).Active = True Then
                Dim inters As Object = SegmentsIntersecting(seg, rightsegments(count))
                If inters(0) = 3 Then
                    If inters(3) = 1 Then
                        rightsegments(count).Active = False
                        rightsegments.Insert(count, New MeshSegment(seg.StartNode, rightsegments(count).EndNode))
                        rightsegments.Insert(count, New MeshSegment(rightsegments(count + 1).StartNode, seg.StartNode))
                    Else
                        If inters(3) = 3 Then
                            rightsegments(count).Active = False
                            rightsegments.Insert(count, New MeshSegment(seg.EndNode, rightsegments(count).EndNode))
                            rightsegments.Insert(count, New MeshSegment(rightsegments(count + 1).StartNode, seg.EndNode))
                        End If
                    End If
                End If
            End If
        Next

        ' Same split procedure applied to the bottom list.
        For count = 0 To Bottomsegments.Count - 1
            If Bottomsegments(count).Active = True Then
                Dim inters As Object = SegmentsIntersecting(seg, Bottomsegments(count))
                If inters(0) = 3 Then
                    If inters(3) = 1 Then
                        Bottomsegments(count).Active = False
                        Bottomsegments.Insert(count, New MeshSegment(seg.StartNode, Bottomsegments(count).EndNode))
                        Bottomsegments.Insert(count, New MeshSegment(Bottomsegments(count + 1).StartNode, seg.StartNode))
                    Else
                        If inters(3) = 3 Then
                            Bottomsegments(count).Active = False
                            Bottomsegments.Insert(count, New MeshSegment(seg.EndNode, Bottomsegments(count).EndNode))
                            Bottomsegments.Insert(count, New MeshSegment(Bottomsegments(count + 1).StartNode, seg.EndNode))
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Uses only the first two components; for example (1,2)·(3,4) = 3 + 8 = 11.
    ''' </summary>
    Function dotProduct(ByVal u, ByVal v)
        Return u(0) * v(0) + u(1) * v(1)
    End Function
    ''' <summary>
    ''' Z component of the 3D cross product, positive when v turns counterclockwise from u; for
    ''' example (1,2)×(3,4) = 1·4 − 2·3 = −2.
    ''' </summary>
    Function cross2D(ByVal u, ByVal v)
        Return (u(0) * v(1) - u(1) * v(0))
    End Function
    ''' <summary>
    ''' Removes inactive entries from leftsegments one at a time, restarting the scan after each
    ''' removal.
    ''' </summary>
    Sub ClearDeactiveSegments()
        Dim ris = False
        Dim count As Integer
        Do While ris = False
            ' Without this check an empty list would make the For loop run zero times, ris would
            ' never become True, and the Do loop would never end.
            If leftsegments.Count = 0 Then Exit Do
            For count = 0 To leftsegments.Count - 1
                If leftsegments(count).Active = False Then
                    ' Exit For is needed because RemoveAt shifts the later indices and shrinks
                    ' Count, so the scan restarts from index 0.
                    leftsegments.RemoveAt(count)
                    Exit For
                ElseIf count = leftsegments.Count - 1 Then
                    ' This is reached only when every entry up to the last one is active, which
                    ' ends the outer loop.
                    ris = True
                End If
            Next
        Loop

    End Sub
End Class
