Partial Module WalerAnalysis
    Partial Public Class Waler


        ''' <summary>
        ''' Builds a beam finite-element model of this waler for one stage, solves it, and writes
        ''' the results back into Results.RES(stageNo). Supports come from the fixity sets, with a
        ''' free node added at each midspan and optional corner pins at either end. Distributed and
        ''' point loads come from Results. After a successful solve, shear, moment and deflection
        ''' are stored at each station, and the support reactions are handed on to the supporting
        ''' members.
        ''' </summary>
        Private Sub FEM_SolutionNewTest(ByVal stageNo As Integer, ByRef writeReport As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef fixityMode As Integer, ByRef project As CountryLookup.ProjectModel, ByRef fullLength As Boolean, ByRef firstOption As Integer, ByRef secondOption As Integer, ByRef offset As Double, ByVal thirdOption As Integer, ByVal fourthOption As Integer)
            Dim fixitySets As New List(Of WalerFixity)
            Dim lastIndex As Integer = -1
            If writeReport = True Then
                report.Add_SimpleText("-----------------------------------------------")
                report.Add_SimpleText("Perform 'FEM_Solution' for the Stage No: " & stageNo)
                report.Add_SimpleText("-----------------------------------------------")
            End If
            ' The list must hold at least one entry, since its last entry is always read. The
            ' first entry's Length3 is not read, because the first support is placed at position
            ' 0.
            fixitySets = SetWalerBeamFixitySets(stageNo, fixityMode, project, fullLength, firstOption, secondOption, offset, thirdOption, fourthOption)
            Dim upperBound As Integer = Me.Results.CoordX.GetUpperBound(0)
            ' weightsI and weightsJ copy the stage's end intensities, and resultSlots only sets
            ' the upper bound of the result loop after the solve.
            Dim weightsI(upperBound) As Double
            Dim weightsJ(upperBound) As Double
            Dim resultSlots(upperBound) As Double
            For index As Integer = 0 To upperBound
                weightsI(index) = Me.Results.RES(stageNo).WeightI(index)
                weightsJ(index) = Me.Results.RES(stageNo).WeightJ(index)
            Next
            Dim supportPositions As New List(Of Double)
            Dim nodePositions As New List(Of Double)
            Dim supportFixed As New List(Of Boolean)
            Dim supportHinged As New List(Of Boolean)
            Dim nodeFixed As New List(Of Boolean)
            Dim elementHinged As New List(Of Boolean)
            ' Every support is added as fixed and not hinged. The six lists that follow run in
            ' parallel, with one entry per support or per node.
            supportPositions.Add(0)
            supportFixed.Add(True)
            supportHinged.Add(False)
            For index As Integer = 1 To fixitySets.Count - 2
                supportPositions.Add(fixitySets(index).Length3)
                supportFixed.Add(True)
                supportHinged.Add(False)
            Next
            lastIndex = fixitySets.Count - 1
            supportPositions.Add(fixitySets(lastIndex).Length3)
            supportFixed.Add(True)
            supportHinged.Add(False)
            ' Each span between consecutive supports becomes two elements, with a free node at its
            ' midpoint. Example: supports at 0, 4 and 10 give nodes 0, 2, 4, 7 and 10, fixed as T,
            ' F, T, F, T.
            For index As Integer = 1 To supportPositions.Count - 1
                nodePositions.Add(supportPositions(index - 1))
                nodeFixed.Add(supportFixed(index - 1))
                elementHinged.Add(supportHinged(index - 1))
                nodePositions.Add((supportPositions(index - 1) + supportPositions(index)) / 2)
                nodeFixed.Add(False)
                elementHinged.Add(False)
            Next
            ' The loop adds only the left support of each span, so the last support is appended
            ' here to close the node list.
            nodePositions.Add(supportPositions(supportPositions.Count - 1))
            nodeFixed.Add(supportFixed(supportPositions.Count - 1))
            elementHinged.Add(supportHinged(supportPositions.Count - 1))
            Dim startPinDistance As Double
            ' With a start corner fixity, a fixed node is inserted at the pin distance and node 0
            ' is freed, so the end overhangs the pin. Example: nodes 0, 2, 4 with a pin at 0.3
            ' become 0, 0.3, 2, 4. Elements join consecutive entries, so the pin must lie before
            ' the old second node for positions to stay ascending.
            If StartFixPointType > FixityFree And StartWalerIndex >= 0 Then
                startPinDistance = project.Walers(StartWalerIndex).ReturnCornerPointPinDistanceFromStart(StartFixPointType, project)
                nodePositions.Insert(1, startPinDistance)
                nodeFixed(0) = False
                elementHinged(0) = False
                nodeFixed.Insert(1, True)
                elementHinged.Insert(1, False)
            End If
            Dim endPinDistance As Double
            Dim insertAt As Integer
            ' The end pin is inserted just before the last node. insertAt is then recomputed
            ' because the list has grown, and the last node is freed.
            If EndFixPointType > FixityFree And EndWalerIndex >= 0 Then
                endPinDistance = project.Walers(EndWalerIndex).ReturnCornerPointPinDistanceEndFromStart(EndFixPointType, Me, project, fullLength)
                insertAt = nodePositions.Count - 1
                nodePositions.Insert(insertAt, endPinDistance)
                nodeFixed.Insert(insertAt, True)
                elementHinged.Insert(insertAt, False)
                insertAt = nodePositions.Count - 1
                nodeFixed(insertAt) = False
                elementHinged(insertAt) = False
            End If
            ' Nodes are numbered from 1, in list order. A fixed node gets its first two restraint
            ' flags set and its third cleared.
            Dim fem As New HelixPile.FEManalysis()
            For index As Integer = 1 To nodePositions.Count
                fem.AddNewNode(nodePositions(index - 1), 0, index)
                If nodeFixed(index - 1) = True Then
                    fem.FixNode(index, True, True, False)
                End If
            Next
            ' Element k joins nodes k and k+1 and uses the section's E and I. The two branches
            ' differ only in the first flag, which takes the hinge value.
            For index As Integer = 1 To nodePositions.Count - 1
                If elementHinged(index - 1) = True Then
                    fem.AddNewElements(index, index, index + 1, 1, Return_E(project), Return_I(project), True, False, False)
                Else
                    fem.AddNewElements(index, index, index + 1, 1, Return_E(project), Return_I(project), False, False, False)
                End If
            Next
            Dim interpolatedLoad As Double
            ' Each Results segment carries a trapezoid load running from WeightI at its start
            ' station to WeightJ at its end station, applied negated in element-local coordinates.
            ' Positions are rounded to 10 decimals so that floating-point noise does not break the
            ' containment tests. A segment lying wholly inside an element is loaded as it is.
            For index As Integer = 0 To Me.Results.SpanLength.GetUpperBound(0) - 1
                For nodeIndex As Integer = 1 To nodePositions.Count - 1
                    If Math.Round(Me.Results.SpanLength(index), 10) >= Math.Round(nodePositions(nodeIndex - 1), 10) And Math.Round(Me.Results.SpanLength(index + 1), 10) <= Math.Round(nodePositions(nodeIndex), 10) Then
                        fem.elementlist(nodeIndex - 1).AddNewDistributedLoad(Me.Results.SpanLength(index) - nodePositions(nodeIndex - 1), Me.Results.SpanLength(index + 1) - nodePositions(nodeIndex - 1), -Me.Results.RES(stageNo).WeightI(index), -Me.Results.RES(stageNo).WeightJ(index + 1))
                        Exit For
                    End If
                    ' A segment that straddles a node is split at that node using the linearly
                    ' interpolated intensity. Example: a segment from 3 to 5 running 10→20, with a
                    ' node at 4, gives 15 at the node. The element before the node gets 10→15, and
                    ' the next element gets 15→20 over local 0 to 1.
                    If Math.Round(Me.Results.SpanLength(index), 10) > Math.Round(nodePositions(nodeIndex - 1), 10) And Math.Round(Me.Results.SpanLength(index), 10) < Math.Round(nodePositions(nodeIndex), 10) And Math.Round(Me.Results.SpanLength(index + 1), 10) > Math.Round(nodePositions(nodeIndex), 10) Then
                        interpolatedLoad = Me.Results.RES(stageNo).WeightI(index) + (Me.Results.RES(stageNo).WeightJ(index + 1) - Me.Results.RES(stageNo).WeightI(index)) * (nodePositions(nodeIndex) - Me.Results.SpanLength(index)) / (Me.Results.SpanLength(index + 1) - Me.Results.SpanLength(index))
                        fem.elementlist(nodeIndex - 1).AddNewDistributedLoad(Me.Results.SpanLength(index) - nodePositions(nodeIndex - 1), nodePositions(nodeIndex) - nodePositions(nodeIndex - 1), -Me.Results.RES(stageNo).WeightI(index), -interpolatedLoad)
                        ' If no element follows the node, the Catch discards the exception and the
                        ' part of the segment past the node is not loaded.
                        Try
                            fem.elementlist(nodeIndex).AddNewDistributedLoad(0, Me.Results.SpanLength(index + 1) - nodePositions(nodeIndex), -interpolatedLoad, -Me.Results.RES(stageNo).WeightJ(index + 1))
                        Catch ex As Exception
                        End Try
                        Exit For
                    End If
                Next
            Next
            ' Each nonzero QL is applied once, negated, to the first element whose closed range
            ' contains its station, so a station exactly on a node loads the earlier element at
            ' its end. These comparisons are not rounded.
            For index As Integer = 0 To Me.Results.SpanLength.GetUpperBound(0) - 1
                For nodeIndex As Integer = 1 To nodePositions.Count - 1
                    If Me.Results.SpanLength(index) >= nodePositions(nodeIndex - 1) And Me.Results.SpanLength(index) <= nodePositions(nodeIndex) Then
                        If Me.Results.RES(stageNo).QL(index) = 0 Then Exit For
                        fem.elementlist(nodeIndex - 1).AddNewPointLoad(Me.Results.SpanLength(index) - nodePositions(nodeIndex - 1), -Me.Results.RES(stageNo).QL(index))
                        Exit For
                    End If
                Next
            Next
            ' If solve returns False, the user gets a message and the method returns without
            ' writing results or passing reactions.
            If fem.solve() Then
                ' Deflections read back from the elements are divided by this project value.
                Dim scale As Single = CSng(project.GeneralInfo.x)
                Dim reactions() As Double
                Dim reactionMatrix(,) As Single
                Dim insideValues(,) As Single
                Dim insideValuesJ(,) As Single
                Dim startValues(,) As Single
                Dim endValues(,) As Single
                For index As Integer = 0 To resultSlots.GetUpperBound(0)
                    For nodeIndex As Integer = 1 To nodePositions.Count - 1
                        If Me.Results.SpanLength(index) > nodePositions(nodeIndex - 1) And Me.Results.SpanLength(index) < nodePositions(nodeIndex) Then
                            insideValues = fem.elementlist(nodeIndex - 1).ReturnValuesAtX(Me.Results.SpanLength(index) - nodePositions(nodeIndex - 1))
                            Me.Results.RES(stageNo).VI(index) = insideValues(2, 1)
                            insideValuesJ = fem.elementlist(nodeIndex - 1).ReturnValuesAtX(Me.Results.SpanLength(index) - nodePositions(nodeIndex - 1))
                            Me.Results.RES(stageNo).VJ(index) = insideValuesJ(2, 1)
                            Me.Results.RES(stageNo).MI(index) = insideValues(3, 1)
                            Me.Results.RES(stageNo).MJ(index) = insideValues(3, 1)
                            Me.Results.RES(stageNo).DYI(index) = fem.elementlist(nodeIndex - 1).ReturnValuesAtX(Me.Results.SpanLength(index) - nodePositions(nodeIndex - 1)) / scale
                            Me.Results.RES(stageNo).DYJ(index) = Me.Results.RES(stageNo).DYI(index)
                        Else
                            ' A station exactly on a node takes its J side from the start of the
                            ' element to its right. Together with the end-of-element case, this
                            ' lets the I/J pair hold different values on either side of a node.
                            If Me.Results.SpanLength(index) = nodePositions(nodeIndex - 1) Then
                                startValues = fem.elementlist(nodeIndex - 1).ReturnValuesAtX(0.0)
                                Me.Results.RES(stageNo).VJ(index) = startValues(2, 1)
                                Me.Results.RES(stageNo).MJ(index) = startValues(3, 1)
                                Me.Results.RES(stageNo).DYJ(index) = fem.elementlist(nodeIndex - 1).ReturnValuesAtX(0.0) / scale
                            End If
                            If Me.Results.SpanLength(index) = nodePositions(nodeIndex) Then
                                ' The 0.999999999 factor evaluates just inside the element's far
                                ' end, so the value belongs to this element and not to the one
                                ' after the node.
                                endValues = fem.elementlist(nodeIndex - 1).ReturnValuesAtX(0.999999999 * (Me.Results.SpanLength(index) - nodePositions(nodeIndex - 1)))
                                Me.Results.RES(stageNo).VI(index) = endValues(2, 1)
                                Me.Results.RES(stageNo).MI(index) = endValues(3, 1)
                                Me.Results.RES(stageNo).DYI(index) = fem.elementlist(nodeIndex - 1).ReturnValuesAtX(Me.Results.SpanLength(index) - nodePositions(nodeIndex - 1)) / scale
                            End If
                        End If
                    Next
                Next

                ' One reaction is read per fixity set, from rows 2·index+2 of column 1 of the
                ' reaction matrix. Example: index 0 reads row 2 and index 1 reads row 4.
                Dim reactionCount As Integer = fixitySets.Count - 1
                ReDim reactions(reactionCount)
                reactionMatrix = fem.ReturnReactions()

                For index As Integer = 0 To reactionCount
                    reactions(index) = reactionMatrix(2 * index + 2, 1)
                Next
                ' The reactions are adjusted to horizontal before PassLoadToSupportsNew
                ' distributes them, by fixity set, to the struts and anchors.
                AdjustReactionsToHorizontal(reactions, project.DesignSections, project.WallPerimeters, project.DesignLoads)
                PassLoadToSupportsNew(stageNo, fixitySets, project.Struts, reactions, project.Anchors, project, False)

            Else
                MsgBox("Simulation failed to solve", vbOKOnly)
                Return

            End If
        End Sub
        ''' <summary>
        ''' This reads StartWalerIndex from the instance it is called on and uses the plan width of
        ''' that waler at its own level. pinType 1 returns half the width and 2 the full width. Any
        ''' other value, including 0, matches no Case and returns the Double default 0. Example: a
        ''' width of 0.8 with pinType 1 gives 0.4.
        ''' </summary>
        Private Function ReturnCornerPointPinDistanceFromStart(ByRef pinType As Integer, ByRef project As CountryLookup.ProjectModel) As Double '' pinType values 0 Start, 1 Center, 2 End
            Dim walerLevel As Integer = project.Walers(StartWalerIndex).WL_Index
            Dim planWidth As Double = project.Walers(StartWalerIndex).Return_MyPlanWidth(project.DesignLoads, project.Connectors2, walerLevel, project, True)
            Select Case pinType
                Case Is = 1
                    Return planWidth / 2
                Case Is = 2
                    Return planWidth
            End Select
        End Function
        ''' <summary>
        ''' The distance is measured from the start of the waler passed in, as its length less half
        ''' or all of the end waler's plan width. Example: length 12 and width 0.8 with pinType 2
        ''' give 11.2. Any other pinType returns 0.
        ''' </summary>
        Public Function ReturnCornerPointPinDistanceEndFromStart(ByRef pinType As Integer, ByRef waler As Waler, ByRef project As CountryLookup.ProjectModel, fullLength As Boolean) As Double '' pinType values 0 Start, 1 Center, 2 End
            Dim walerLevel As Integer = project.Walers(EndWalerIndex).WL_Index
            Dim planWidth As Double = project.Walers(EndWalerIndex).Return_MyPlanWidth(project.DesignLoads, project.Connectors2, walerLevel, project, True)
            Dim walerLength As Double = waler.ReturnLength(project.Nodes, project.Connectors, project.WallPerimeters, project.Walers, fullLength)
            Select Case pinType
                Case Is = 1
                    Return walerLength - planWidth / 2
                Case Is = 2
                    Return walerLength - planWidth
            End Select
        End Function

        ''' <summary>
        ''' The sum starts from initialMoment and adds the moment about the pivot station of each
        ''' segment from fromIndex up to the pivot. Each segment splits into a uniform block of
        ''' loadsI(i), with its arm reduced by half the segment length, and a triangular excess up
        ''' to loadsJ(i+1), with its arm reduced by two thirds. Example: pivot at 10 and a uniform 1
        ''' over 0..2 give 2·1·(10−1) = 18.
        ''' </summary>
        Public Function Mtop_about_i(ByVal pivotIndex As Integer, ByVal fromIndex As Integer, ByRef pointLoads As Double(), ByRef loadsJ As Double(), ByVal loadsI As Double(), ByVal initialMoment As Double, ByVal stageNo As Integer) As Double
            Dim upper As Integer = loadsJ.GetUpperBound(0)
            Dim i As Integer
            Dim segmentMoment As Double
            Dim arm, segmentLength As Double
            Dim S As Double = initialMoment
            For i = fromIndex To pivotIndex - 1
                arm = Me.Results.SpanLength(pivotIndex) - Me.Results.SpanLength(i)
                segmentLength = Me.Results.SpanLength(i + 1) - Me.Results.SpanLength(i)
                segmentMoment = segmentLength * loadsI(i) * (arm - segmentLength / 2) + 0.5 * (loadsJ(i + 1) - loadsI(i)) * segmentLength * (arm - 2 * segmentLength / 3)
                S += segmentMoment
                S += pointLoads(i) * arm
            Next
            Return S
        End Function
        ''' <summary>
        ''' This mirrors Mtop_about_i for the segments from the pivot to toIndex. Here the arm runs
        ''' from the pivot to each segment's far station i+1, and each step adds pointLoads(i) times
        ''' that arm.
        ''' </summary>
        Public Function Mbot_about_i(ByVal pivotIndex As Integer, ByVal toIndex As Integer, ByRef pointLoads As Double(), ByRef loadsJ As Double(), ByVal loadsI As Double(), ByVal initialMoment As Double, ByVal stageNo As Integer) As Double
            Dim upper As Integer = loadsJ.GetUpperBound(0)
            Dim i As Integer
            Dim segmentMoment As Double
            Dim arm, segmentLength As Double
            Dim S As Double = initialMoment
            For i = pivotIndex To toIndex - 1
                arm = Me.Results.SpanLength(i + 1) - Me.Results.SpanLength(pivotIndex)
                segmentLength = Me.Results.SpanLength(i + 1) - Me.Results.SpanLength(i)
                segmentMoment = segmentLength * loadsI(i) * (arm - segmentLength / 2) + 0.5 * (loadsJ(i + 1) - loadsI(i)) * segmentLength * (arm - 2 * segmentLength / 3)
                S += segmentMoment
                S += pointLoads(i) * arm
            Next
            Return S
        End Function
        ''' <summary>
        ''' The loads over the stations from startIndex to endIndex are integrated in closed form
        ''' against the weight x(s−x)²/s², where s is the span and x is measured from startIndex.
        ''' This is the standard fixed-end-moment kernel P·a·b²/L². Each segment's uniform part uses
        ''' the antiderivative of x(1−x/s)². The linear part uses that antiderivative together with
        ''' the one for x²(1−x/s)², with x0 taken out. A span of zero or less returns 0.
        ''' </summary>
        Private Function IntegrateLoadFirstOrder(stageNo As Integer, ByRef loadsJ As Double(), ByRef loadsI As Double(), ByRef pointLoads As Double(), ByVal startIndex As Integer, ByVal endIndex As Integer) As Double
            Dim position As Double
            Dim x0 As Double
            Dim x1, ratio, remainder, dx As Double
            Dim SumOfM1i As Double = 0
            Dim SumOfM2i As Double = 0
            Dim slope, startLoad As Double
            Dim span As Double = Me.Results.SpanLength(endIndex) - Me.Results.SpanLength(startIndex)
            If span > 0 Then
                Dim termA, termB, termC, termD As Double
                For position = startIndex + 1 To endIndex
                    x0 = Me.Results.SpanLength(CInt(position - 1)) - Me.Results.SpanLength(startIndex)
                    x1 = Me.Results.SpanLength(CInt(position)) - Me.Results.SpanLength(startIndex)
                    dx = x1 - x0
                    If dx > 0 Then
                        startLoad = loadsI(CInt(position - 1))
                        termA = x1 * x1 / 2 - 2 * x1 * x1 * x1 / (3 * span) + x1 * x1 * x1 * x1 / (4 * span * span)
                        termB = x0 ^ 2 / 2 - 2 * x0 ^ 3 / (3 * span) + x0 ^ 4 / (4 * span * span)
                        SumOfM1i -= startLoad * (termA - termB)
                        slope = (loadsJ(CInt(position)) - loadsI(CInt(position - 1))) / dx
                        termA = x1 ^ 3 / 3 - 2 * x1 ^ 4 / (4 * span) + x1 ^ 5 / (5 * span * span)
                        termC = x0 ^ 3 / 3 - 2 * x0 ^ 4 / (4 * span) + x0 ^ 5 / (5 * span * span)
                        termB = x0 * (x1 ^ 2 / 2 - 2 * x1 ^ 3 / (3 * span) + x1 ^ 4 / (4 * span * span))
                        termD = x0 * (x0 ^ 2 / 2 - 2 * x0 ^ 3 / (3 * span) + x0 ^ 4 / (4 * span * span))
                        SumOfM2i -= slope * termA - slope * termC - (slope * termB - slope * termD)
                    End If
                    ' Point loads are read at each step's far station, so the load at startIndex
                    ' is never used. Example: s = 10 and P = 5 at x = 4 give 5·0.4·0.6²·10 = 7.2,
                    ' which is subtracted.
                    ratio = x1 / span
                    remainder = (span - x1) / span
                    termA = pointLoads(CInt(position)) * ratio * remainder * remainder * span
                    SumOfM1i -= termA
                Next
            End If
            Return SumOfM1i + SumOfM2i
        End Function


        ''' <summary>
        ''' This does the same integration against the far-end weight x²(s−x)/s², the P·a²·b/L²
        ''' kernel. The uniform and point terms are subtracted into SumOfM2i and the linear terms
        ''' added into SumOfM1i. The final −SumOfM2i + SumOfM1i therefore returns every contribution
        ''' as positive, whereas the first-order result is negative.
        ''' </summary>
        Private Function IntegrateLoadSecondOrder(stageNo As Integer, ByRef loadsJ As Double(), ByRef loadsI As Double(), ByRef pointLoads As Double(), ByVal startIndex As Integer, ByVal endIndex As Integer) As Double
            Dim position As Double
            Dim x0 As Double
            Dim x1, ratio, remainder, dx As Double
            Dim SumOfM2i As Double = 0
            Dim SumOfM1i As Double = 0
            Dim span As Double = Me.Results.SpanLength(endIndex) - Me.Results.SpanLength(startIndex)
            If span > 0 Then
                Dim termA, termB As Double
                For position = startIndex + 1 To endIndex
                    x0 = Me.Results.SpanLength(CInt(position - 1)) - Me.Results.SpanLength(startIndex)
                    x1 = Me.Results.SpanLength(CInt(position)) - Me.Results.SpanLength(startIndex)
                    dx = x1 - x0
                    If dx > 0 Then
                        Dim startLoad As Double = loadsI(CInt(position - 1))
                        termA = startLoad * (span * x1 ^ 3 / 3 - x1 ^ 4 / 4) / (span * span)
                        termB = startLoad * (span * x0 ^ 3 / 3 - x0 ^ 4 / 4) / (span * span)
                        SumOfM2i -= termA - termB
                        Dim slope As Double = (loadsJ(CInt(position)) - loadsI(CInt(position - 1))) / dx
                        termA = slope / (span * span) * (-x1 ^ 5 / 5 + (span + x0) * x1 ^ 4 / 4 - x0 * span * x1 ^ 3 / 3)
                        termB = slope / (span * span) * (-x0 ^ 5 / 5 + (span + x0) * x0 ^ 4 / 4 - x0 * span * x0 ^ 3 / 3)
                        SumOfM1i += termA - termB
                    End If
                    ' Example: s = 10 and P = 5 at x = 4 give 5·0.16·0.6·10 = 4.8, against 7.2 for
                    ' the start-end weight.
                    ratio = x1 / span
                    remainder = (span - x1) / span
                    termA = pointLoads(CInt(position)) * ratio * ratio * remainder * span
                    SumOfM2i -= termA
                Next
            End If
            Return -SumOfM2i + SumOfM1i
        End Function
    End Class
End Module
