' Solves the waler as a one-dimensional beam on elastic supports and writes its shear, moment and
' deflection back into the results for one load column. Support positions are collected into
' parallel arrays, sorted, and grouped where several land on the same wall element index. Joint
' locations and extra in-between nodes are then turned into FEM nodes and elements. Spring weights
' and line loads are spread onto those elements before solving. After a successful solve, results
' are read back at each wall point, and the node reactions go to AdjustReactionsToHorizontal and
' then PassLoadToSupports.
Imports DeepEx
Imports DeepEx.FEM
Imports Elegant.Ui

Partial Module WalerAnalysis
    Partial Public Class Waler


        ''' <summary>
        ''' Node and support positions are wall coordinates compared directly with
        ''' Results.SpanLength, so every list here must use that same axis.
        ''' </summary>
        Private Sub FEM_SolutionWithPinJoints(ByVal col As Integer, ByRef iswater As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef nodecounter As Integer, ByRef SoilLayerList As List(Of NodeTools.Node), ByRef ClayLayerList As List(Of GeometryHelpers.NodeWithLayers), ByRef WallPerimeter As List(Of WallModel.WallPerimeter), ByRef SD As CountryLookup.ProjectModel, ByVal placejointsonlywhereneeded As Boolean, ByRef jointsnonabs As Integer, ByRef newjints As Integer, ByRef Depth_FEM_Solution As Double, ByVal firstWalerIndex As Integer, ByVal lastWalerIndex As Integer)
            Dim locationsofnewnodes As New List(Of Double)
            ' The joint candidate list comes from HYDpinJointLocations only when WalerSectionType
            ' is 1; any other type reuses LocationList.
            If WalerSectionType = 1 Then
                locationsofnewnodes = HYDpinJointLocations()
            Else
                locationsofnewnodes = LocationList
            End If

            Dim locationsofnewnodesnonlinearsprings As New List(Of Double)

            ' Nonlinear spring locations are appended to the joint list, so later loops test every
            ' joint against every interval rather than relying on the list's order.
            If SD.Connectors2(WL_Index).v = BinaryResources.GetDouble(8) Then
                locationsofnewnodesnonlinearsprings = HYDpinJointLocationsnl(locationsofnewnodes, SoilLayerList, ClayLayerList, WallPerimeter, SD.Walers, placejointsonlywhereneeded)
                For ik As Integer = 0 To locationsofnewnodesnonlinearsprings.Count - 1
                    locationsofnewnodes.Add(locationsofnewnodesnonlinearsprings.Item(ik))
                Next
                ' Only the nonlinear list is sorted; locationsofnewnodes keeps its appended order.
                locationsofnewnodesnonlinearsprings.Sort() 'to have the list in the right order
            End If

            ' With joints placed only where needed, Depth_FEM_Solution joins both candidate lists
            ' so a node can be created at that depth.
            If placejointsonlywhereneeded = True Then
                GeometryHelpers.ListAddVal(locationsofnewnodes, Depth_FEM_Solution)
                GeometryHelpers.ListAddVal(locationsofnewnodesnonlinearsprings, Depth_FEM_Solution)
            End If

            Dim i As Integer
            Dim Istart As Integer = -1
            ' For water cases a header is written to the report before any results exist.
            If iswater Then
                report.Add_SimpleText("")
                report.Add_SimpleText("iFLX = " & col)
                report.Add_SimpleText("'               R                  L                     EI")
            End If
            Dim walerynew() As Double
            Dim walernonewnew(), isValue() As Integer
            Dim walerstartingnewnew(), walerendingnewnew() As Integer


            ' Seeds the parallel support arrays with one start entry. ReDim leaves the position at
            ' 0, and the type code is 2, or 3 when jointsnonabs gives a separate start index.
            If placejointsonlywhereneeded = False Then
                If StartWalerIndex >= 0 Then
                    ReDim walerynew(0), isValue(0), walerendingnewnew(0), walerstartingnewnew(0)
                    isValue(0) = 2
                Else
                    i = i
                End If
            ElseIf jointsnonabs <> StartWalerIndex And jointsnonabs >= 0 Then
                ReDim walerynew(0), isValue(0), walerendingnewnew(0), walerstartingnewnew(0)
                isValue(0) = 3
                walerstartingnewnew(0) = jointsnonabs
                If StartWalerIndex >= 0 Then
                    If SD.Walers(StartWalerIndex).HasExtensions(SD.Walers) = True Then
                        ReDim walerynew(1), isValue(1), walerendingnewnew(1), walerstartingnewnew(1)
                        walerynew(1) = Depth_FEM_Solution
                        isValue(1) = 2
                    End If
                End If
            Else
                ReDim walerynew(0), isValue(0), walerendingnewnew(0), walerstartingnewnew(0)
                isValue(0) = 2
            End If
            ' The last span coordinate marks the far end of the wall and is passed on for
            ' positioning.
            Dim WallyElastic_Upp As Double = Results.SpanLength(Results.SpanLength.GetUpperBound(0))


            ' The parallel arrays are handed over for the strut, anchor and waler positions to be
            ' added, and nodecounter is passed too. The code below relies on walerynew having a
            ' usable upper bound after this call.
            Call PositionAllAStrutAnchorWalerExtendedArrays(SD, col, walerynew, isValue, walerendingnewnew, nodecounter, walerstartingnewnew, SD.Nodes, SD.Connectors, SD.WallPerimeters, SD.Walers, placejointsonlywhereneeded, WallyElastic_Upp)

            ' Adds the closing entry at the last span coordinate, type 2. In the extension branch
            ' the end of lastWalerIndex is added first.
            If placejointsonlywhereneeded = False Then
                If EndWalerIndex >= 0 Then
                    Istart = walerynew.GetUpperBound(0) + 1
                    ReDim Preserve walerynew(Istart), isValue(Istart), walerendingnewnew(Istart), walerstartingnewnew(Istart)
                    walerynew(Istart) = Results.SpanLength(Results.SpanLength.GetUpperBound(0))
                    isValue(Istart) = 2
                Else
                    Istart = walerynew.GetUpperBound(0)
                End If
            ElseIf newjints <> EndWalerIndex And EndWalerIndex >= 0 Then
                If SD.Walers(EndWalerIndex).HasExtensions(SD.Walers) = True Then
                    Istart = walerynew.GetUpperBound(0) + 1
                    ReDim Preserve walerynew(Istart), isValue(Istart), walerendingnewnew(Istart), walerstartingnewnew(Istart)
                    walerynew(Istart) = Results.SpanLength(lastWalerIndex)
                    isValue(Istart) = 2
                End If
                Istart = walerynew.GetUpperBound(0) + 1
                ReDim Preserve walerynew(Istart), isValue(Istart), walerendingnewnew(Istart), walerstartingnewnew(Istart)

                walerynew(Istart) = Results.SpanLength(Results.SpanLength.GetUpperBound(0))
                isValue(Istart) = 2
            Else
                Istart = walerynew.GetUpperBound(0) + 1
                ReDim Preserve walerynew(Istart), isValue(Istart), walerendingnewnew(Istart), walerstartingnewnew(Istart)
                walerynew(Istart) = Results.SpanLength(Results.SpanLength.GetUpperBound(0))
                isValue(Istart) = 2
            End If

            ' Holds one wall element index per support entry. It is sized before sorting because
            ' sorting does not change the count.
            ReDim walernonewnew(Istart)
            ' Exchange sort of the positions in ascending order. The same swaps go to isValue and
            ' both index arrays, so each entry keeps its own data.
            For i = 0 To walerynew.GetUpperBound(0) - 1
                Dim k As Integer = 0
                For k = i + 1 To walerynew.GetUpperBound(0)
                    If walerynew(k) <= walerynew(i) Then
                        Call GeometryHelpers.SwapValues(walerynew(k), walerynew(i))
                        Call GeometryHelpers.SwapValues(isValue(k), isValue(i))
                        Call GeometryHelpers.SwapValues(walerendingnewnew(k), walerendingnewnew(i))
                        Call GeometryHelpers.SwapValues(walerstartingnewnew(k), walerstartingnewnew(i))
                    End If
                Next
            Next
            ' Each sorted position is turned into a wall element index through Find_iAtX.
            For i = 0 To Istart
                walernonewnew(i) = Find_iAtX(walerynew(i))
            Next i
            i = Istart
            walernonewnew(i) = Find_iAtX(walerynew(i))
            ' The copy keeps walernonewnew intact for the grouping below.
            Dim ListWeUsed(Istart) As Integer
            For i = 0 To Istart
                ListWeUsed(i) = walernonewnew(i)
            Next

            Dim ListWeUsedNEW() As Integer
' Removes duplicate element indices in place, keeping first occurrences in order. Each removal
' shifts the tail left, shrinks the array and restarts the scan. Example: {3,5,5,8} becomes
' {3,5,8}.
Reminimizing:
            Dim k2 As Integer
            For i = 0 To ListWeUsed.GetUpperBound(0) - 1
                For k2 = i + 1 To ListWeUsed.GetUpperBound(0)
                    If ListWeUsed(i) = ListWeUsed(k2) Then
                        Dim i1 As Integer
                        For i1 = k2 To ListWeUsed.GetUpperBound(0) - 1
                            ListWeUsed(i1) = ListWeUsed(i1 + 1)
                        Next
                        ReDim Preserve ListWeUsed(ListWeUsed.GetUpperBound(0) - 1)
                        GoTo Reminimizing
                    End If
                Next
            Next

            ' ni is the last index of the deduplicated list. ListWeUsedNEW starts at -1, so after
            ' counting it holds the number of extra entries that share each index.
            Dim ni As Integer = ListWeUsed.GetUpperBound(0)
            ReDim ListWeUsedNEW(ni)
            Dim i2 As Integer
            For i2 = 0 To ni
                ListWeUsedNEW(i2) = -1
            Next
            Dim haunchrealistransvec(,) As Double
            Dim anchrealistransvec(,), strutrealistrans(,) As Integer
            ' Grouping runs only if duplicates were removed; otherwise the three 2D arrays stay
            ' unassigned.
            If ni < Istart Then
                Dim i3 As Integer
                For i3 = 0 To ni
                    Dim k3 As Integer
                    ' Counts the matches for each unique index. In the {3,5,5,8} example
                    ' ListWeUsedNEW becomes {0,1,0}, so Maxkoloba is 1.
                    For k3 = 0 To Istart
                        If ListWeUsed(i3) = (walernonewnew(k3)) Then
                            ListWeUsedNEW(i3) = ListWeUsedNEW(i3) + 1
                        End If
                    Next
                Next
                Dim Maxkoloba As Integer = 0
                Dim i4 As Integer
                For i4 = 0 To ni
                    If ListWeUsedNEW(i4) > Maxkoloba Then Maxkoloba = ListWeUsedNEW(i4)
                Next
                ' Each row is one unique element index, and each column is one of the support
                ' entries that share it.
                ReDim haunchrealistransvec(ni, Maxkoloba)
                ReDim anchrealistransvec(ni, Maxkoloba)
                ReDim strutrealistrans(ni, Maxkoloba)
                Dim i5 As Integer
                For i5 = 0 To ni
                    Dim k5 As Integer = 0

                    Dim i6 As Integer
                    For i6 = 0 To Istart
                        If ListWeUsed(i5) = (walernonewnew(i6)) Then
                            haunchrealistransvec(i5, k5) = walerstartingnewnew(i6)
                            anchrealistransvec(i5, k5) = isValue(i6)
                            strutrealistrans(i5, k5) = walerendingnewnew(i6)
                            k5 = k5 + 1
                        End If
                    Next
                Next
                ' The 1D arrays shrink to one entry per unique index and keep the first entry of
                ' each group. The full groups stay in the 2D arrays for PassLoadToSupports.
                ReDim walernonewnew(ni)
                ReDim walerstartingnewnew(ni)
                ReDim isValue(ni)
                ReDim walerendingnewnew(ni)
                Dim i7 As Integer
                For i7 = 0 To ni
                    walernonewnew(i7) = ListWeUsed(i7)
                    walerstartingnewnew(i7) = CInt(haunchrealistransvec(i7, 0))
                    isValue(i7) = anchrealistransvec(i7, 0)
                    walerendingnewnew(i7) = strutrealistrans(i7, 0)
                Next
                Istart = ni
            End If
            ' DxDyI_j gives the upper bound for the result loop below.
            Dim NumberOfWallElements As Integer = Results.CoordX.GetUpperBound(0)
            Dim si_j(NumberOfWallElements), sj_j(NumberOfWallElements) As Double

            Dim DxDyI_j(NumberOfWallElements) As Double
            For i = 0 To NumberOfWallElements
                si_j(i) = Results.RES(col).WeightI(i)
                sj_j(i) = Results.RES(col).WeightJ(i)
            Next

            ' iphao fixes how many reactions are read after the solve, one per grouped support.
            Dim iphao As Integer = Istart

            Dim pierwierzwod As List(Of Double) = New List(Of Double)()
            Dim shortlistwierzwod As List(Of Double) = New List(Of Double)()
            Dim pierwierzwodbool As List(Of Boolean) = New List(Of Boolean)()
            Dim shortlistwierzwodbool As List(Of Boolean) = New List(Of Boolean)()
            Dim iskept2 As List(Of Boolean) = New List(Of Boolean)()
            Dim iskept2short As List(Of Boolean) = New List(Of Boolean)()
            Dim j As Integer
            Dim iskept As Boolean
            ' The first FEM node is the coordinate from BinaryResources.GetDouble(8), not
            ' walerynew(0), and it is fixed.
            pierwierzwod.Add(BinaryResources.GetDouble(8))
            pierwierzwodbool.Add(True)
            iskept2.Add(False)

            ' For each support interval, joint locations strictly inside it become free nodes
            ' marked as joints. The support position at the interval's end becomes a fixed node,
            ' marked as a joint only if a joint location equals it exactly.
            For j = 1 To walerynew.Length - 1
                iskept = False
                ' Joints outside every interval, or equal only to walerynew(0), create no node.
                For i = 1 To locationsofnewnodes.Count
                    If locationsofnewnodes(i - 1) < walerynew(j) And locationsofnewnodes(i - 1) > walerynew(j - 1) Then
                        pierwierzwod.Add(locationsofnewnodes(i - 1))
                        pierwierzwodbool.Add(False)
                        iskept2.Add(True)
                    ElseIf locationsofnewnodes(i - 1) = walerynew(j) Then
                        iskept = True
                    End If
                Next
                If iskept Then
                    pierwierzwod.Add(walerynew(j))
                    pierwierzwodbool.Add(True)
                    iskept2.Add(True)
                Else
                    pierwierzwod.Add(walerynew(j))
                    pierwierzwodbool.Add(True)
                    iskept2.Add(False)
                End If
            Next


            ' Inserts an extra node between every pair of neighbours; it is never fixed and never
            ' a joint. Nodes {a,b} become {a, (a+b)/c, b}, where c is
            ' BinaryResources.GetDouble(11).
            For j = 1 To pierwierzwod.Count - 1
                shortlistwierzwod.Add(pierwierzwod(j - 1))
                shortlistwierzwodbool.Add(pierwierzwodbool(j - 1))
                iskept2short.Add(iskept2(j - 1))
                shortlistwierzwod.Add((pierwierzwod(j - 1) + pierwierzwod(j)) / BinaryResources.GetDouble(11))
                shortlistwierzwodbool.Add(False)
                iskept2short.Add(False)
            Next
            shortlistwierzwod.Add(pierwierzwod(pierwierzwod.Count - 1))
            shortlistwierzwodbool.Add(pierwierzwodbool(pierwierzwod.Count - 1))
            iskept2short.Add(iskept2(pierwierzwod.Count - 1))


            ' Any nonlinear spring location switches the model to plastic mode.
            Dim fem As HelixPile.FEManalysis = New HelixPile.FEManalysis()
            If locationsofnewnodesnonlinearsprings.Count > 0 Then fem.isplastic = True

            ' Node numbers start at 1 and follow list order. Fixed nodes get two restraint flags
            ' set and the third clear.
            For i = 1 To shortlistwierzwod.Count
                fem.AddNewNode(shortlistwierzwod(i - 1), 0, i)
                If shortlistwierzwodbool(i - 1) = True Then fem.FixNode(i, True, True, False)
            Next

            Dim iskept3 As Boolean
            ' Element i joins nodes i and i+1, and a joint flag on its start node sets the seventh
            ' argument. The ninth argument is also set when that node's coordinate matches a
            ' nonlinear spring location after rounding.
            For i = 1 To shortlistwierzwod.Count - 1
                If iskept2short(i - 1) Then
                    iskept3 = True
                    For i1 As Integer = 0 To locationsofnewnodesnonlinearsprings.Count - 1
                        If Math.Round(shortlistwierzwod(i - 1), BinaryResources.GetInt(18)) = Math.Round(locationsofnewnodesnonlinearsprings(i1), BinaryResources.GetInt(18)) Then
                            iskept3 = False
                        End If
                    Next
                    If iskept3 Then
                        fem.AddNewElements(i, i, i + 1, 1, Return_E(SD), Return_I(SD), True, False, False)
                    Else
                        fem.AddNewElements(i, i, i + 1, 1, Return_E(SD), Return_I(SD), True, False, True)
                    End If
                Else
                    fem.AddNewElements(i, i, i + 1, 1, Return_E(SD), Return_I(SD), False, False, False)
                End If
            Next

            ' Each wall segment's spring weights are negated and added as a linear support on the
            ' first element that holds the segment. Offsets are measured from that element's start
            ' node.
            For i = 0 To Results.SpanLength.GetUpperBound(0) - 1
                For i2 = 1 To shortlistwierzwod.Count - 1
                    If Results.SpanLength(i) >= shortlistwierzwod(i2 - 1) And Results.SpanLength(i + 1) <= shortlistwierzwod(i2) Then
                        fem.elementlist(i2 - 1).AddNewSupport(Results.SpanLength(i) - shortlistwierzwod(i2 - 1), Results.SpanLength(i + 1) - shortlistwierzwod(i2 - 1), -Results.RES(col).WeightI(i), -Results.RES(col).WeightJ(i + 1))
                        Exit For
                    ElseIf Results.SpanLength(i) > shortlistwierzwod(i2 - 1) And (Results.SpanLength(i) * BinaryResources.GetDouble(425)) < shortlistwierzwod(i2) And Results.SpanLength(i + 1) > shortlistwierzwod(i2) Then
                        Dim NewlocalWyJ As Double = Results.RES(col).WeightI(i) + (Results.RES(col).WeightJ(i + 1) - Results.RES(col).WeightI(i)) * (shortlistwierzwod(i2) - Results.SpanLength(i)) / (Results.SpanLength(i + 1) - Results.SpanLength(i))


                        fem.elementlist(i2 - 1).AddNewSupport(Results.SpanLength(i) - shortlistwierzwod(i2 - 1), shortlistwierzwod(i2) - shortlistwierzwod(i2 - 1), -Results.RES(col).WeightI(i), -NewlocalWyJ)
                        fem.elementlist(i2).AddNewSupport(BinaryResources.GetDouble(426), Results.SpanLength(i + 1) - shortlistwierzwod(i2), -NewlocalWyJ, -Results.RES(col).WeightJ(i + 1))
                        Exit For
                    End If
                Next
            Next


            ' Each segment's QL load is placed as a negated point-distributed force on the first
            ' element whose range holds the segment's start coordinate.
            For i = 0 To Results.SpanLength.GetUpperBound(0) - 1
                For i2 = 1 To shortlistwierzwod.Count - 1
                    If Results.SpanLength(i) >= shortlistwierzwod(i2 - 1) And Results.SpanLength(i) <= shortlistwierzwod(i2) Then
                        ' A load equal to BinaryResources.GetDouble(8) adds nothing.
                        If Results.RES(col).QL(i) = BinaryResources.GetDouble(8) Then Exit For
                        fem.elementlist(i2 - 1).AddNewDistributedForce(Results.SpanLength(i) - shortlistwierzwod(i2 - 1), -Results.RES(col).QL(i))
                        Exit For
                    End If
                Next
            Next

            ' If solve returns False, no results or reactions are written.
            If fem.solve() Then


                ' Deflections from the elements are divided by this value before storing.
                Dim g As Single = SD.GeneralInfo.x


                ' Rows 2 and 3, column 1, of each element evaluation go into shear and moment. A
                ' point strictly inside an element gets the same values on both sides.
                For i = 0 To DxDyI_j.GetUpperBound(0)
                    For i2 = 1 To shortlistwierzwod.Count - 1
                        If Results.SpanLength(i) > shortlistwierzwod(i2 - 1) And Results.SpanLength(i) < shortlistwierzwod(i2) Then
                            Dim rrr2(,) As Single
                            rrr2 = fem.elementlist(i2 - 1).calculate(Results.SpanLength(i) - shortlistwierzwod(i2 - 1))
                            Results.RES(col).VI(i) = rrr2(2, 1)
                            Dim rrr22(,) As Single
                            rrr22 = fem.elementlist(i2 - 1).calculate(Results.SpanLength(i) - shortlistwierzwod(i2 - 1))
                            Results.RES(col).VJ(i) = rrr22(2, 1)
                            Results.RES(col).MI(i) = rrr2(3, 1)
                            Results.RES(col).MJ(i) = rrr2(3, 1)
                            Results.RES(col).DYI(i) = fem.elementlist(i2 - 1).calculate(Results.SpanLength(i) - shortlistwierzwod(i2 - 1)) / g
                            Results.RES(col).DYJ(i) = Results.RES(col).DYI(i)
                        Else
                            If Results.SpanLength(i) = shortlistwierzwod(i2 - 1) Then
                                Dim rrr3(,) As Single
                                rrr3 = fem.elementlist(i2 - 1).calculate(BinaryResources.GetDouble(426))
                                Results.RES(col).VJ(i) = rrr3(2, 1)
                                Results.RES(col).MJ(i) = rrr3(3, 1)
                                Results.RES(col).DYJ(i) = fem.elementlist(i2 - 1).calculate(BinaryResources.GetDouble(426)) / g
                            End If
                            If Results.SpanLength(i) = shortlistwierzwod(i2) Then
                                Dim rrr4(,) As Single
                                ' The end side is evaluated at the local offset scaled by
                                ' BinaryResources.GetDouble(427).
                                rrr4 = fem.elementlist(i2 - 1).calculate(BinaryResources.GetDouble(427) * (Results.SpanLength(i) - shortlistwierzwod(i2 - 1)))
                                Results.RES(col).VI(i) = rrr4(2, 1)
                                Results.RES(col).MI(i) = rrr4(3, 1)
                                Results.RES(col).DYI(i) = fem.elementlist(i2 - 1).calculate(Results.SpanLength(i) - shortlistwierzwod(i2 - 1)) / g
                            End If
                        End If
                    Next
                Next

                ' Support i3 reads row 2*i3+2 of the reaction matrix, so support 0 uses row 2 and
                ' support 1 uses row 4.
                Dim ReactionUpKN(iphao) As Double
                Dim allreactionsuppress(,) As Single
                allreactionsuppress = fem.ReturnReactions()

                Dim i3 As Integer
                For i3 = 0 To iphao
                    ReactionUpKN(i3) = allreactionsuppress(2 * i3 + 2, 1)
                Next
                ' Reactions are adjusted with the design sections, perimeters and loads before
                ' they reach the supports.
                AdjustReactionsToHorizontal(ReactionUpKN, SD.DesignSections, SD.WallPerimeters, SD.DesignLoads)

                ' The grouped arrays let PassLoadToSupports share each reaction among all supports
                ' on the same element index.
                PassLoadToSupports(col, walerstartingnewnew, isValue, walerendingnewnew, ListWeUsedNEW, haunchrealistransvec, anchrealistransvec, strutrealistrans, SD.Struts, ReactionUpKN, SD.Anchors, SD, True)

            Else
                ' A failed solve is reported only through this message box.
                MsgBox("Degree of freedom is zero", CType(BinaryResources.GetInt(27), MsgBoxStyle))
            End If


        End Sub

    End Class
End Module
