Partial Module WalerAnalysis
    Partial Public Class Waler

        ''' <summary>
        ''' Gathers the support positions for stage Combo from struts, anchors and waler ends, then
        ''' sorts them along the waler and merges supports that fall in the same FE element. It then
        ''' builds a beam model with every support fixed, loads it from Results.RES(Combo), solves
        ''' it, writes shear, moment and deflection per station, and passes the reactions to
        ''' PassLoadToSupports.
        ''' </summary>
        Private Sub FEM_Solution(ByVal Combo As Integer, ByRef Trace As Boolean, ByRef write As FormulaFormatting.FractionBuilder, ByRef RowIndex As Integer, ByRef RES As CountryLookup.ProjectModel, ByRef Error_ As Boolean, ByRef StartStrutIndex As Integer, ByRef EndStrutIndex As Integer, ByRef StructureStage As Double, ByVal StartSectionIndex As Integer, ByVal EndSectionIndex As Integer)
            Dim StageIndexes() As Integer
            Dim i As Integer
            Dim WL() As Double
            Dim strItems() As Integer
            Dim ElementIndexes() As Integer
            Dim Angs(,) As Double
            Dim ElementType(,) As Integer
            Dim LocationType(,) As Integer
            Dim LastIndex As Integer = -1
            Dim LastSupportIndex As Integer
            Dim p As Integer
            Dim j As Integer
            Dim UniqueCount As Integer
            Dim Counter As Integer
            Dim z As Double
            Dim AnchorE1() As Integer
            Dim Gather As Integer
            Dim SupportX As List(Of Double)
            Dim NodeX As List(Of Double)
            Dim SupportFixed As List(Of Boolean)
            Dim SupportHinged As List(Of Boolean)
            Dim NodeFixed As List(Of Boolean)
            Dim NodeHinged As List(Of Boolean)
            Dim n As Integer
            Dim DiaRK As HelixPile.FEManalysis

            ' When Trace is set, the report gets a header naming the calculation stage.
            If Trace = True Then
                write.Add_SimpleText("")
                write.Add_SimpleText("Calculation Stage " + CStr(Combo))
                write.Add_SimpleText("")
            End If

            ' The parallel arrays WL, strItems, ElementIndexes and StageIndexes are created here,
            ' one slot per support. A code of 2 marks a waler-end slot and a code of 3 marks a
            ' strut slot.
            If Error_ = False Then
                If StartWalerIndex >= 0 Then
                    ReDim WL(0)
                    ReDim strItems(0)
                    ReDim ElementIndexes(0)
                    ReDim StageIndexes(0)
                    strItems(0) = 2
                End If
            ElseIf StartStrutIndex <> StartWalerIndex And StartStrutIndex >= 0 Then
                ' A start strut that is different from the start waler gets its own slot, carrying
                ' the strut index. A start waler with extensions then adds a second slot at
                ' StructureStage.
                ReDim WL(0)
                ReDim strItems(0)
                ReDim ElementIndexes(0)
                ReDim StageIndexes(0)
                strItems(0) = 3
                StageIndexes(0) = StartStrutIndex
                If StartWalerIndex >= 0 Then
                    If RES.Walers(StartWalerIndex).HasExtensions(RES.Walers) Then
                        ReDim WL(1)
                        ReDim strItems(1)
                        ReDim ElementIndexes(1)
                        ReDim StageIndexes(1)
                        WL(1) = StructureStage
                        strItems(1) = 2
                    End If
                End If
            Else
                ReDim WL(0)
                ReDim strItems(0)
                ReDim ElementIndexes(0)
                ReDim StageIndexes(0)
                strItems(0) = 2
            End If

            ' z is the last span coordinate, meaning the waler end. It is passed on along with the
            ' arrays, which the next call fills by reference and which can raise Error_.
            z = Results.SpanLength(Results.SpanLength.GetUpperBound(0))
            PositionAllAStrutAnchorWalerExtendedArrays(RES, Combo, WL, strItems, ElementIndexes, RowIndex, StageIndexes, RES.Nodes, RES.Connectors, RES.WallPerimeters, RES.Walers, Error_, z)

            ' One end slot with code 2 is appended at the waler end, except when Error_ is False
            ' and there is no end waler. In that case LastIndex stays on the last filled slot.
            If Error_ = False Then
                If EndWalerIndex >= 0 Then
                    LastIndex = WL.GetUpperBound(0) + 1
                    ReDim Preserve WL(LastIndex), strItems(LastIndex), ElementIndexes(LastIndex), StageIndexes(LastIndex)
                    WL(LastIndex) = Results.SpanLength(Results.SpanLength.GetUpperBound(0))
                    strItems(LastIndex) = 2
                Else
                    LastIndex = WL.GetUpperBound(0)
                End If
            ElseIf EndStrutIndex <> EndWalerIndex And EndWalerIndex >= 0 Then
                ' An end waler with extensions first adds a slot at the end section's span
                ' coordinate, ahead of the slot at the waler end.
                If RES.Walers(EndWalerIndex).HasExtensions(RES.Walers) Then
                    LastIndex = WL.GetUpperBound(0) + 1
                    ReDim Preserve WL(LastIndex), strItems(LastIndex), ElementIndexes(LastIndex), StageIndexes(LastIndex)
                    WL(LastIndex) = Results.SpanLength(EndSectionIndex)
                    strItems(LastIndex) = 2
                End If
                LastIndex = WL.GetUpperBound(0) + 1
                ReDim Preserve WL(LastIndex), strItems(LastIndex), ElementIndexes(LastIndex), StageIndexes(LastIndex)
                WL(LastIndex) = Results.SpanLength(Results.SpanLength.GetUpperBound(0))
                strItems(LastIndex) = 2
            Else
                LastIndex = WL.GetUpperBound(0) + 1
                ReDim Preserve WL(LastIndex), strItems(LastIndex), ElementIndexes(LastIndex), StageIndexes(LastIndex)
                WL(LastIndex) = Results.SpanLength(Results.SpanLength.GetUpperBound(0))
                strItems(LastIndex) = 2
            End If

            Dim iWL(LastIndex) As Integer           'Array mapping the X to the index in the FE elements
            ' This exchange sort puts the slots in ascending order of X and moves all four
            ' parallel arrays together, so each slot keeps its own data. Because the test is <=,
            ' equal X values are swapped as well.
            For p = 0 To WL.GetUpperBound(0) - 1
                For j = p + 1 To WL.GetUpperBound(0)
                    If WL(j) <= WL(p) Then
                        GeometryHelpers.SwapValues(WL(j), WL(p))
                        GeometryHelpers.SwapValues(strItems(j), strItems(p))
                        GeometryHelpers.SwapValues(ElementIndexes(j), ElementIndexes(p))
                        GeometryHelpers.SwapValues(StageIndexes(j), StageIndexes(p))
                    End If
                Next j
            Next p

            ' Each support X is mapped to the index of the FE element that contains it, so
            ' supports can be grouped by element.
            For i = 0 To LastIndex
                iWL(i) = Find_iAtX(WL(i))        'iWL(i) Returns the index of the FE element above the X coordinate stored at point i
            Next i
            i = LastIndex
            iWL(i) = Find_iAtX(WL(i))

            Dim uiWL(LastIndex) As Integer  'Unique i indicies list
            For i = 0 To LastIndex
                uiWL(i) = iWL(i)
            Next i

            'Calculates the number of unique X coordinates from the anchor and struts
Retry_Unique:
            ' Each time a duplicate is found, later entries shift left, the array shrinks by one
            ' and the scan restarts. For example, {3, 5, 5, 8} becomes {3, 5, 8}.
            UniqueCount = uiWL.GetUpperBound(0)
            For i = 0 To UniqueCount - 1
                For p = i + 1 To UniqueCount
                    If uiWL(i) = uiWL(p) Then
                        For j = p To UniqueCount - 1
                            uiWL(j) = uiWL(j + 1)
                        Next j
                        ReDim Preserve uiWL(UniqueCount - 1)
                        GoTo Retry_Unique
                    End If
                Next p
            Next i
            ' UniqueCount is an upper bound, so the number of distinct elements is UniqueCount +
            ' 1.
            UniqueCount = uiWL.GetUpperBound(0)           ' This is now the number of unique X locations of struts/anchors

            ' Each counter starts at -1, so after counting it holds the number of supports in that
            ' element minus one. An element with two supports ends at 1.
            ReDim AnchorE1(UniqueCount)
            For i = 0 To UniqueCount
                AnchorE1(i) = -1
            Next i

            'Number of repeats at each unique element
            If UniqueCount < LastIndex Then
                For i = 0 To UniqueCount
                    For p = 0 To LastIndex
                        If uiWL(i) = iWL(p) Then
                            AnchorE1(i) += 1
                        End If
                    Next p
                Next i

                ' Gather takes the largest counter, which becomes the upper bound of the second
                ' dimension of the grouping tables.
                Gather = 0
                For i = 0 To UniqueCount
                    If AnchorE1(i) > Gather Then
                        Gather = AnchorE1(i)
                    End If
                Next i

                ' There is one row per distinct element, and its columns hold each support that
                ' falls in that element, in sorted order.
                ReDim Angs(UniqueCount, Gather)
                ReDim LocationType(UniqueCount, Gather)
                ReDim ElementType(UniqueCount, Gather)
                For i = 0 To UniqueCount
                    Counter = 0
                    For p = 0 To LastIndex
                        If uiWL(i) = iWL(p) Then
                            Angs(i, Counter) = StageIndexes(p)
                            LocationType(i, Counter) = strItems(p)
                            ElementType(i, Counter) = ElementIndexes(p)
                            Counter += 1
                        End If
                    Next p
                Next i

                ' The per-support arrays collapse to one entry per element, taken from the first
                ' support of each group. The full groups stay in Angs, LocationType and
                ' ElementType.
                ReDim iWL(UniqueCount)
                ReDim StageIndexes(UniqueCount)
                ReDim strItems(UniqueCount)
                ReDim ElementIndexes(UniqueCount)
                For i = 0 To UniqueCount
                    iWL(i) = uiWL(i)
                    StageIndexes(i) = CInt(Angs(i, 0))
                    strItems(i) = LocationType(i, 0)
                    ElementIndexes(i) = ElementType(i, 0)
                Next i
                ' When no element holds two supports, this block is skipped: AnchorE1 stays all -1
                ' and the grouping tables are never allocated.
                LastIndex = UniqueCount
            End If

            ' GetUpperBound gives the last station index, so each array holds StationCount + 1
            ' entries.
            Dim StationCount As Integer = Results.CoordX.GetUpperBound(0)
            Dim LoadI(StationCount) As Double
            Dim LoadJ(StationCount) As Double
            Dim Stations(StationCount) As Double
            For i = 0 To StationCount
                LoadI(i) = Results.RES(Combo).WeightI(i)
                LoadJ(i) = Results.RES(Combo).WeightJ(i)
            Next i

            ' The reaction count is fixed here, after any grouping and before the model's node
            ' list is built.
            LastSupportIndex = LastIndex
            SupportX = New List(Of Double)
            NodeX = New List(Of Double)
            SupportFixed = New List(Of Boolean)
            SupportHinged = New List(Of Boolean)
            NodeFixed = New List(Of Boolean)
            NodeHinged = New List(Of Boolean)

            ' The first support sits at the coordinate from resource 8 rather than at WL(0). Slots
            ' 1 to WL.Length − 2 follow, and all of them are fixed and none hinged.
            SupportX.Add(BinaryResources.GetDouble(8))
            SupportFixed.Add(True)
            SupportHinged.Add(False)
            For i = 1 To WL.Length - 2
                SupportX.Add(WL(i))
                SupportFixed.Add(True)
                SupportHinged.Add(False)
            Next i
            SupportX.Add(WL(LastIndex))
            SupportFixed.Add(True)
            SupportHinged.Add(False)

            'Add a free node in the middle of each span
            For i = 1 To SupportX.Count - 1
                ' The node list alternates support and intermediate node, so three supports give
                ' five nodes.
                NodeX.Add(SupportX(i - 1))
                NodeFixed.Add(SupportFixed(i - 1))
                NodeHinged.Add(SupportHinged(i - 1))
                NodeX.Add((SupportX(i - 1) + SupportX(i)) / BinaryResources.GetDouble(11))
                NodeFixed.Add(False)
                NodeHinged.Add(False)
            Next i
            NodeX.Add(SupportX(SupportX.Count - 1))
            NodeFixed.Add(SupportFixed(SupportX.Count - 1))
            NodeHinged.Add(SupportHinged(SupportX.Count - 1))

            Dim StartPinX As Double
            ' A start pin adds a fixed node at index 1 at the pin distance, and node 0 is released
            ' to a free end.
            If StartFixPointType > 0 And StartWalerIndex >= 0 Then
                StartPinX = RES.Walers(StartWalerIndex).ReturnCornerPointPinDistanceFromStart(StartFixPointType, RES)
                NodeX.Insert(1, StartPinX)
                NodeFixed(0) = False
                NodeHinged(0) = False
                NodeFixed.Insert(1, True)
                NodeHinged.Insert(1, False)
            End If

            Dim EndPinX As Double
            ' An end pin adds a fixed node just before the last node, and the last node is
            ' released. UniqueCount is reused here only as a list index.
            If EndFixPointType > 0 And EndWalerIndex >= 0 Then
                EndPinX = RES.Walers(EndWalerIndex).ReturnCornerPointPinDistanceEndFromStart(EndFixPointType, Me, RES, Error_)
                UniqueCount = NodeX.Count - 1
                NodeX.Insert(UniqueCount, EndPinX)
                NodeFixed.Insert(UniqueCount, True)
                NodeHinged.Insert(UniqueCount, False)
                UniqueCount = NodeX.Count - 1
                NodeFixed(UniqueCount) = False
                NodeHinged(UniqueCount) = False
            End If

            'Create New FEManalysis Object
            DiaRK = New HelixPile.FEManalysis
            ' Node ids are 1-based in list order. Element i below joins node i to node i + 1.
            For i = 1 To NodeX.Count
                DiaRK.AddNewNode(NodeX(i - 1), 0, i)
                If NodeFixed(i - 1) Then
                    DiaRK.FixNode(i, True, True, False)
                End If
            Next i

            For i = 1 To NodeX.Count - 1
                If NodeHinged(i - 1) Then
                    DiaRK.AddNewElements(i, i, i + 1, 1, Return_E(RES), Return_I(RES), True, False, False)
                Else
                    DiaRK.AddNewElements(i, i, i + 1, 1, Return_E(RES), Return_I(RES), False, False, False)
                End If
            Next i

            'Distributed loads
            Dim InterpolatedLoad As Double
            ' Distributed loads between consecutive stations go to the element that holds them,
            ' comparing positions rounded to the digit count from resource 16. The named member is
            ' called with local start and end offsets and negated end intensities.
            For i = 0 To Results.SpanLength.GetUpperBound(0) - 1
                For n = 1 To NodeX.Count - 1
                    If Math.Round(Results.SpanLength(i), BinaryResources.GetInt(16)) >= Math.Round(NodeX(n - 1), BinaryResources.GetInt(16)) And Math.Round(Results.SpanLength(i + 1), BinaryResources.GetInt(16)) <= Math.Round(NodeX(n), BinaryResources.GetInt(16)) Then
                        CallByName(DiaRK.elementlist(n - 1), TextDecoder.Decode("", 60996), CallType.Method, Results.SpanLength(i) - NodeX(n - 1), Results.SpanLength(i + 1) - NodeX(n - 1), -Results.RES(Combo).WeightI(i), -Results.RES(Combo).WeightJ(i + 1))
                        Exit For
                    End If
                    ' A segment that starts inside element n and runs past its right node is split
                    ' at that node. With ends 10 and 20 over 1.0 to 2.0 and the node at 1.5,
                    ' InterpolatedLoad = 15.
                    If Math.Round(Results.SpanLength(i), BinaryResources.GetInt(16)) > Math.Round(NodeX(n - 1), BinaryResources.GetInt(16)) And Math.Round(Results.SpanLength(i), BinaryResources.GetInt(16)) < Math.Round(NodeX(n), BinaryResources.GetInt(16)) And Math.Round(Results.SpanLength(i + 1), BinaryResources.GetInt(16)) > Math.Round(NodeX(n), BinaryResources.GetInt(16)) Then
                        InterpolatedLoad = Results.RES(Combo).WeightI(i) + (Results.RES(Combo).WeightJ(i + 1) - Results.RES(Combo).WeightI(i)) * (NodeX(n) - Results.SpanLength(i)) / (Results.SpanLength(i + 1) - Results.SpanLength(i))
                        CallByName(DiaRK.elementlist(n - 1), TextDecoder.Decode("", 60996), CallType.Method, Results.SpanLength(i) - NodeX(n - 1), NodeX(n) - NodeX(n - 1), -Results.RES(Combo).WeightI(i), -InterpolatedLoad)
                        ' When the crossed node is the last one, no element n exists, and the Try
                        ' drops the second part.
                        Try
                            CallByName(DiaRK.elementlist(n), TextDecoder.Decode("", 60996), CallType.Method, 0, Results.SpanLength(i + 1) - NodeX(n), -InterpolatedLoad, -Results.RES(Combo).WeightJ(i + 1))
                        Catch ex As Exception
                        End Try
                        Exit For
                    End If
                Next n
            Next i

            'Point loads
            For i = 0 To Results.SpanLength.GetUpperBound(0) - 1
                ' Point moments are applied for stations 0 to the next-to-last, on the first
                ' element whose closed range holds the station.
                For n = 1 To NodeX.Count - 1
                    If Results.SpanLength(i) >= NodeX(n - 1) And Results.SpanLength(i) <= NodeX(n) Then
                        ' A station whose QL equals resource value 8 leaves the element search
                        ' without adding a load.
                        If Results.RES(Combo).QL(i) = BinaryResources.GetDouble(8) Then
                            Exit For
                        End If
                        CallByName(DiaRK.elementlist(n - 1), TextDecoder.Decode("", 58671), CallType.Method, Results.SpanLength(i) - NodeX(n - 1), -Results.RES(Combo).QL(i))
                        Exit For
                    End If
                Next n
            Next i

            ' The results below are written only when the solve succeeds.
            If CBool(DiaRK.solve()) Then
                Dim Scale As Single = CSng(RES.GeneralInfo.x)
                Dim Reactions() As Double
                Dim ReactionMatrix(,) As Single
                Dim ForcesI(,) As Single
                Dim ForcesJ(,) As Single
                Dim ForcesAtStart(,) As Single
                Dim ForcesAtEnd(,) As Single
                For i = 0 To Stations.GetUpperBound(0)
                    For n = 1 To NodeX.Count - 1
                        If Results.SpanLength(i) > NodeX(n - 1) And Results.SpanLength(i) < NodeX(n) Then
                            ForcesI = CType(CallByName(DiaRK.elementlist(n - 1), TextDecoder.Decode("", 59724), CallType.Get, Results.SpanLength(i) - NodeX(n - 1)), Single(,))
                            Results.RES(Combo).VI(i) = ForcesI(2, 1)
                            ForcesJ = CType(CallByName(DiaRK.elementlist(n - 1), TextDecoder.Decode("", 60612), CallType.Get, Results.SpanLength(i) - NodeX(n - 1)), Single(,))
                            Results.RES(Combo).VJ(i) = ForcesJ(2, 1)
                            Results.RES(Combo).MI(i) = ForcesI(3, 1)
                            Results.RES(Combo).MJ(i) = ForcesI(3, 1)
                            Results.RES(Combo).DYI(i) = CallByName(DiaRK.elementlist(n - 1), TextDecoder.Decode("", 61379), CallType.Get, Results.SpanLength(i) - NodeX(n - 1)) / Scale
                            Results.RES(Combo).DYJ(i) = Results.RES(Combo).DYI(i)
                        Else
                            ' A station on an element's start node sets only its J side, evaluated
                            ' at the local offset from resource 426.
                            If Results.SpanLength(i) = NodeX(n - 1) Then
                                ForcesAtStart = CType(CallByName(DiaRK.elementlist(n - 1), TextDecoder.Decode("", 60612), CallType.Get, BinaryResources.GetDouble(426)), Single(,))
                                Results.RES(Combo).VJ(i) = ForcesAtStart(2, 1)
                                Results.RES(Combo).MJ(i) = ForcesAtStart(3, 1)
                                Results.RES(Combo).DYJ(i) = CallByName(DiaRK.elementlist(n - 1), TextDecoder.Decode("", 61379), CallType.Get, BinaryResources.GetDouble(426)) / Scale
                            End If
                            If Results.SpanLength(i) = NodeX(n) Then
                                ForcesAtEnd = CType(CallByName(DiaRK.elementlist(n - 1), TextDecoder.Decode("", 60612), CallType.Get, BinaryResources.GetDouble(428) * (Results.SpanLength(i) - NodeX(n - 1))), Single(,))
                                Results.RES(Combo).VI(i) = ForcesAtEnd(2, 1)
                                Results.RES(Combo).MI(i) = ForcesAtEnd(3, 1)
                                Results.RES(Combo).DYI(i) = CallByName(DiaRK.elementlist(n - 1), TextDecoder.Decode("", 61379), CallType.Get, Results.SpanLength(i) - NodeX(n - 1)) / Scale
                            End If
                        End If
                    Next n
                Next i

                'Returns reactions
                ReDim Reactions(LastSupportIndex)
                ReactionMatrix = CType(DiaRK.ReturnReactions(), Single(,))
                For i = 0 To LastSupportIndex
                    ' Reaction i is read from row 2 × i + 2, which is every second row starting at
                    ' row 2, one per support up to LastSupportIndex.
                    Reactions(i) = ReactionMatrix(2 * i + 2, 1)
                Next i
                AdjustReactionsToHorizontal(Reactions, RES.DesignSections, RES.WallPerimeters, RES.DesignLoads)
                ' The grouping tables let PassLoadToSupports share each reaction among all
                ' supports that were merged into one element.
                PassLoadToSupports(Combo, StageIndexes, strItems, ElementIndexes, AnchorE1, Angs, LocationType, ElementType, RES.Struts, Reactions, RES.Anchors, RES, False)
            Else
                ' When the solve fails, the user is shown a message and no stage results or
                ' reactions are written.
                MsgBox(TextDecoder.Decode("", 60862), CType(BinaryResources.GetInt(27), MsgBoxStyle))
            End If
        End Sub

    End Class

End Module
