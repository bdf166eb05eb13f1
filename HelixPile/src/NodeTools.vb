''' <summary>
''' Node stores a point with a name, a string tag, a list index and global X, Y and Z coordinates.
''' Tags come from SetNextTag, which draws on a counter shared by every Node, so tags made in one
''' run never repeat. The shared helpers find nodes in a list by tag or by position and report a
''' miss as -1, "" or Nothing rather than throwing. Position matching goes through
''' GeometryHelpers.NodesMatchPlan, with an extra elevation test where the caller asks for one.
''' </summary>
Module NodeTools

    Public Class Node

        'Constructor
        Sub New(Optional useTag As Boolean = False)

            ' With useTag False, which is the default, TAG stays Nothing and the shared counter is
            ' not advanced; Clone relies on this to make untagged copies.
            If useTag = True Then TAG = SetNextTag() 'Auto assign the next tag

        End Sub

        'Essential Items
        Public Name As String 'THIS IS THE NODE'S UNIQUE NAME
        Public TAG As String 'THIS IS THE NODE'S UNIQUE TAG
        Public Index As Integer 'THIS IS THE NODE'S UNIQUE INDEX (USED FOR SAVING MESH NODES)

        'Properties
        Public X As Double 'Global X-Coordinate
        Public Y As Double 'Global Y-Coordinate
        Public Z As Double 'Global Z-Coordinate
        Public IsSurface As Boolean

        'Optional Properties
        Public Plan As PathDetection.PathShape
        Public DetectPath As PathDetection.PathShape 'selection outline of the 2D plan drawing

        ''' <summary>
        ''' Starts at -1 so that the first SetNextTag call yields "tid0". It is only ever
        ''' incremented, so values are not reused within a run.
        ''' </summary>
        Public Shared TagCounter As Integer = -1


        ''' <summary>
        ''' Scales all three coordinates by convL and, when DoRound is set, rounds each to 2
        ''' decimals after scaling. For example, X = 3.2808 with convL = 0.3048 gives 0.99998784,
        ''' which rounds to 1.00. convL is ByRef but is never changed here.
        ''' </summary>
        Public Sub ModifyUnits(ByRef convL As Double, Optional DoRound As Boolean = False)

            X *= convL
            Y *= convL
            Z *= convL 'ASSUMES ALL RESULTS ARE IN FEET AND HAVE TO GO INTO FT.
            If DoRound = True Then
                X = Math.Round(X, 2)
                Y = Math.Round(Y, 2)
                Z = Math.Round(Z, 2)
            End If

        End Sub

        ''' <summary>
        ''' Copies Name, Index, the coordinates and IsSurface. Plan and DetectPath are left Nothing.
        ''' Without KeepTAG the copy's TAG is Nothing, because New(False) neither assigns a tag nor
        ''' uses up a counter value.
        ''' </summary>
        Public Function Clone(ByVal KeepTAG As Boolean) As Node

            Dim copy As New Node(False)
            copy.Name = Name
            copy.Index = Index
            copy.X = X
            copy.Y = Y
            copy.Z = Z
            copy.IsSurface = IsSurface
            If KeepTAG = True Then copy.TAG = TAG 'To preserve the TAG
            Return copy

        End Function

        'Shared Functions
        Public Shared Function SetNextTag() As String

            ' The increment comes before formatting, so the third call in a run returns "tid2".
            TagCounter += 1
            SetNextTag = "tid" & CStr(TagCounter)
            '(If TAG is ever defined as some different format, update it HERE)

        End Function
        ''' <summary>
        ''' Linear search that returns the index of the first node whose TAG equals ThisTAG. It
        ''' returns -1 for a Nothing list, an empty list or no match, so the initial 0 never reaches
        ''' the caller.
        ''' </summary>
        Public Shared Function ReturnNodeIndexFromTag(ByRef NODES As List(Of Node), ByRef ThisTAG As String) As Integer

            ReturnNodeIndexFromTag = 0
            If NODES Is Nothing = True Then
                ReturnNodeIndexFromTag = -1
            Else
                If NODES.Count = 0 Then
                    ReturnNodeIndexFromTag = -1
                Else
                    For i As Integer = 0 To NODES.Count - 1
                        If NODES(i).TAG = ThisTAG Then
                            ReturnNodeIndexFromTag = i
                            Exit Function
                        End If
                    Next
                    ReturnNodeIndexFromTag = -1 'Not Found
                End If
            End If

        End Function
        ''' <summary>
        ''' Returns "" for a Nothing or empty list and for any index outside 0 to Count-1; for
        ''' example, index 3 on a 3-node list gives "".
        ''' </summary>
        Public Shared Function ReturnNodeTagFromIndex(ByRef NODES As List(Of Node), ByRef Index As Integer) As String

            ReturnNodeTagFromIndex = ""
            If NODES Is Nothing = True Then
                ReturnNodeTagFromIndex = ""
            Else
                If NODES.Count = 0 Then
                    ReturnNodeTagFromIndex = ""
                Else
                    'Get the Node
                    If Index < 0 Then
                        ReturnNodeTagFromIndex = ""
                    ElseIf Index > NODES.Count - 1 Then
                        ReturnNodeTagFromIndex = ""
                    Else
                        ReturnNodeTagFromIndex = NODES(Index).TAG
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' Same first-match search as ReturnNodeIndexFromTag, but it returns the node object
        ''' itself, so changes made through the result reach the list entry; a miss returns Nothing.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef NODES As List(Of Node), ByRef ThisTAG As String) As Node

            ReturnFromTag = Nothing
            If NODES Is Nothing = True Then
                ReturnFromTag = Nothing
            Else
                If NODES.Count = 0 Then
                    ReturnFromTag = Nothing
                Else
                    For i As Integer = 0 To NODES.Count - 1
                        If NODES(i).TAG = ThisTAG Then
                            ReturnFromTag = NODES(i)
                            Exit Function
                        End If
                    Next
                    ReturnFromTag = Nothing 'Not Found
                End If
            End If

        End Function
        ''' <summary>
        ''' With REINITIALIZE False the incoming six values act as starting bounds, so several lists
        ''' can be folded into one box. An empty list leaves all six values untouched, and NODES
        ''' must not be Nothing because Count is read first.
        ''' </summary>
        Public Shared Sub FindMaxMinXY(ByRef NODES As List(Of Node), ByRef XMin As Double, ByRef XMax As Double, ByRef YMin As Double, ByRef YMax As Double, ByRef ZMin As Double, ByRef ZMax As Double, Optional REINITIALIZE As Boolean = True)

            If NODES.Count = 0 Then Exit Sub

            If REINITIALIZE = True Then
                XMin = NODES(0).X
                XMax = XMin
                YMin = NODES(0).Y
                YMax = YMin
                ZMin = NODES(0).Z
                ZMax = ZMin 'Assume its coplanar
            End If
            For i As Integer = 0 To NODES.Count - 1
                XMin = Math.Min(NODES(i).X, XMin)
                XMax = Math.Max(XMax, NODES(i).X)
                YMin = Math.Min(NODES(i).Y, YMin)
                YMax = Math.Max(NODES(i).Y, YMax)
                ZMin = Math.Min(NODES(i).Z, ZMin)
                ZMax = Math.Max(NODES(i).Z, ZMax)
            Next

        End Sub

        ''' <summary>
        ''' Each copy keeps its original's tag, so a tag lookup on the new list finds the copy that
        ''' matches the old node.
        ''' </summary>
        Public Shared Function CloneList(ByRef NODES As List(Of Node)) As List(Of Node)

            Dim NewList As New List(Of Node)
            For Each nd As Node In NODES
                NewList.Add(nd.Clone(True))
            Next
            Return NewList

        End Function
        ''' <summary>
        ''' Uses exact Double equality with no tolerance, so coordinates that differ only by
        ''' rounding noise still count as different.
        ''' </summary>
        Public Function NodesAreDifferent(ByRef NDB As Node) As Boolean

            'This compares the coordinates of the two nodes
            If X <> NDB.X Then Return True
            If Y <> NDB.Y Then Return True
            If Z <> NDB.Z Then Return True
            Return False

        End Function
        ''' <summary>
        ''' Collects every index whose node matches this one in plan, including this node's own
        ''' index if it is in the list; no match gives an empty list.
        ''' </summary>
        Public Function ReturnMathchingNodeFromList(ByRef NODES As List(Of Node)) As List(Of Integer)

            Dim IndexList As New List(Of Integer)
            For j As Integer = 0 To NODES.Count - 1
                If GeometryHelpers.NodesMatchPlan(Me, NODES(j), True) = True Then
                    IndexList.Add(j)
                End If
            Next
            Return IndexList

        End Function
        ''' <summary>
        ''' Interpolates along the line from Na to Nb. For example, Na(0,0,0), Nb(10,0,5) and Elev =
        ''' 2 give X = 0 + 2/5 × 10 = 4, Y = 0 and Z = 2. If Na and Nb share a Z, only Z is set (to
        ''' Na.Z), X and Y stay as they were, and Elev is ignored, which also avoids dividing by
        ''' zero.
        ''' </summary>
        Public Sub OffsetNodeAlongPathForElevation(ByRef Na As Node, ByRef Nb As Node, ByRef Elev As Double)

            If Na.Z = Nb.Z Then
                Z = Na.Z
                Exit Sub
            End If

            'Translate the position of Nb along the path to the elevation
            If Na.X = Nb.X Then
                X = Na.X
            Else
                X = Na.X + (Elev - Na.Z) / (Nb.Z - Na.Z) * (Nb.X - Na.X)
            End If
            If Na.Y = Nb.Y Then
                Y = Na.Y
            Else
                Y = Na.Y + (Elev - Na.Z) / (Nb.Z - Na.Z) * (Nb.Y - Na.Y)
            End If
            Z = Elev

        End Sub
        ''' <summary>
        ''' Carries only the coordinates; name, tag and index are not part of the SlabPoint.
        ''' </summary>
        Public Function ToNode3D() As SlabReinforcement.SlabPoint

            Return New SlabReinforcement.SlabPoint With {.X = X, .Y = Y, .Z = Z}

        End Function

        ''' <summary>
        ''' Returns -1 for a Nothing or empty list and when no node matches in plan with the global
        ''' flag set; otherwise returns the first matching index.
        ''' </summary>
        Public Function FindMatchingPlanNodeIndex(ByRef NODES As List(Of Node)) As Integer

            'This is the non-duplicated node function. It finds the first matching node
            FindMatchingPlanNodeIndex = -1
            If NODES Is Nothing = True Then

            ElseIf NODES.Count = 0 Then

            Else
                For j As Integer = 0 To NODES.Count - 1
                    If GeometryHelpers.NodesMatchPlan(Me, NODES(j), True) = True Then
                        Return j
                    End If
                Next
                Return -1
            End If

        End Function
        ''' <summary>
        ''' Returns Nothing, not an empty list, for a Nothing or empty input; otherwise it returns a
        ''' list that may be empty. The entry at IgnoreIndex is skipped. IgnoreZero additionally
        ''' requires that NodesMatchPlan with False fails, and because And is used both calls always
        ''' run. The elevation test rounds to Tol = 2 decimals: 10.004 and 9.996 both give 10.00 and
        ''' match, while 10.004 and 10.006 give 10.00 and 10.01 and do not.
        ''' </summary>
        Public Function FindMatchingPlanNodeIndexList(ByRef NODES As List(Of Node), ByRef IgnoreIndex As Integer, THeckWithElevation As Boolean, Optional ByRef IgnoreZero As Boolean = False) As List(Of Integer)

            If NODES Is Nothing = True Then
                Return Nothing
            ElseIf NODES.Count = 0 Then
                Return Nothing
            End If

            Dim Tol As Integer = 2
            Dim Output As New List(Of Integer)
            If IgnoreZero = True Then 'This is a faster way to solve it.
                If THeckWithElevation = True Then
                    For j As Integer = 0 To NODES.Count - 1
                        If GeometryHelpers.NodesMatchPlan(Me, NODES(j), True) = True And GeometryHelpers.NodesMatchPlan(Me, NODES(j), False) = False Then
                            If IgnoreIndex <> j Then
                                If Math.Round(Z, Tol) = Math.Round(NODES(j).Z, Tol) Then
                                    Output.Add(j)
                                End If
                            End If
                        End If
                    Next
                Else
                    For j As Integer = 0 To NODES.Count - 1
                        If GeometryHelpers.NodesMatchPlan(Me, NODES(j), True) = True And GeometryHelpers.NodesMatchPlan(Me, NODES(j), False) = False Then
                            If IgnoreIndex <> j Then Output.Add(j)
                        End If
                    Next
                End If
            Else
                If THeckWithElevation = True Then
                    For j As Integer = 0 To NODES.Count - 1
                        If GeometryHelpers.NodesMatchPlan(Me, NODES(j), True) = True Then
                            If IgnoreIndex <> j Then
                                If Math.Round(Z, Tol) = Math.Round(NODES(j).Z, Tol) Then
                                    Output.Add(j)
                                End If
                            End If
                        End If
                    Next
                Else
                    For j As Integer = 0 To NODES.Count - 1
                        If GeometryHelpers.NodesMatchPlan(Me, NODES(j), True) = True Then
                            If IgnoreIndex <> j Then Output.Add(j)
                        End If
                    Next
                End If
            End If
            Return Output

        End Function
        ''' <summary>
        ''' In global mode a plan match also needs exactly equal Z, and a mismatch moves on to the
        ''' next node. Otherwise the Z values are compared after rounding both with the same
        ''' BinaryResources.GetInt(16) digit count. An empty list skips the loop and returns -1.
        ''' </summary>
        Public Function FindMatchingNodeIndex(ByRef NODES As List(Of Node), IsGlobal As Boolean) As Integer

            'This is the non-duplicated node function. It finds the first matching node
            FindMatchingNodeIndex = -1
            If NODES Is Nothing = True Then

            Else
                For j As Integer = 0 To NODES.Count - 1
                    If GeometryHelpers.NodesMatchPlan(Me, NODES(j), IsGlobal) = True Then
                        If IsGlobal = True Then
                            If NODES(j).Z <> Z Then Continue For
                            Return j
                        Else
                            If Math.Round(NODES(j).Z, BinaryResources.GetInt(16)) = Math.Round(Z, BinaryResources.GetInt(16)) Then
                                Return j
                            End If
                        End If
                    End If
                Next
                Return -1
            End If

        End Function

        ''' <summary>
        ''' Walks Tgs backwards so that RemoveAt(i) shifts only entries already visited. Both lists
        ''' change: for each found tag, the first node carrying it is removed and the tag is dropped
        ''' from Tgs, so on return Tgs holds only the tags that were not found.
        ''' </summary>
        Public Shared Sub DeleteNodesByTags(ByRef Ns As List(Of Node), ByRef Tgs As List(Of String))

            If Tgs Is Nothing = True Then
                Exit Sub
            ElseIf Tgs.Count = 0 Then
                Exit Sub
            End If
            If Ns Is Nothing = True Then
                Exit Sub
            ElseIf Ns.Count = 0 Then
                Exit Sub
            End If
            For i As Integer = Tgs.Count - 1 To 0 Step -1
                Dim Index As Integer = ReturnNodeIndexFromTag(Ns, Tgs(i))
                If Index >= 0 Then
                    'Delete It In This List
                    Ns.RemoveAt(Index)
                    Tgs.RemoveAt(i)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Gives every node the same Z and leaves X and Y alone; Ns must not be Nothing.
        ''' </summary>
        Public Shared Sub SetElevations(ByRef Ns As List(Of Node), ByRef Elev As Double)

            For Each nd As Node In Ns
                nd.Z = Elev
            Next

        End Sub

    End Class

End Module
