Imports System.Math

Partial Module WalerAnalysis
    Partial Public Class Waler



        ''' <summary>
        ''' Builds a one-dimensional beam finite-element model of the whole waler, with a support at
        ''' each fixity set and with ends that stay free unless pinned. It loads the model from
        ''' stageResults, solves it, writes shear, moment and deflection back into stageResults for
        ''' every station, and hands the support reactions on to PassLoadToSupportsNew.
        ''' </summary>
        Private Sub FEM_SolutionFreeEndsNewTest(ByVal walerIndex As Integer,
                                            ByRef writeReport As Boolean,
                                            ByRef report As FormulaFormatting.FractionBuilder,
                                            ByRef stageIndex As Integer,
                                            ByRef leftWaler As Integer,
                                            ByRef rightWaler As Integer,
                                            ByRef stageResults As WalerBeamStageResults,
                                            ByRef project As CountryLookup.ProjectModel,
                                            ByVal useTemporary As Boolean,
                                            ByRef firstNode As Integer,
                                            ByRef lastNode As Integer,
                                            ByRef lengthTol As Double, ByVal modeA As Integer, ByVal modeB As Integer, Optional ByVal isFinal As Boolean = False)

            'Setup FE model

            'part 0. Set ux for each waler beam node, for the entire waler
            Dim fixitySets As List(Of WalerFixity) = New List(Of WalerFixity)

            ' The report gets a block headed by the waler index only when writeReport is set, and
            ' this happens before any model is built.
            If writeReport Then
                report.Add_SimpleText("")
                report.Add_SimpleText("" & CStr(walerIndex))
                report.Add_SimpleText("")
            End If

            ' Reporting is switched off for this call whatever writeReport holds. The returned
            ' sets give the support positions along the waler through Length3.
            fixitySets = SetWalerBeamFixitySetsFreeEnds((walerIndex), False, report, stageIndex, leftWaler, rightWaler, project, useTemporary, firstNode, firstNode, lengthTol, modeA, modeB, isFinal)

            ' The last span coordinate marks the far end of the waler. Fixity positions are
            ' compared against it to detect a support that sits on the right end.
            Dim WalerEndX As Double = Results.SpanLength(Results.SpanLength.GetUpperBound(0))

            'PART 1. FIX WALER Left END and define initial sets of "Excitation" parameters
            Dim WalerLeftEndIsPinned As Boolean
            ' An end counts as pinned when a fixity set lies on it or when the neighbouring waler
            ' index is the -2 sentinel (see below).
            Dim WalerRightEndIsPinned As Boolean
            WalerLeftEndIsPinned = False
            WalerRightEndIsPinned = False

            Dim P As Integer

            For P = 0 To fixitySets.Count - 1
                ' Rounding both sides to 6 decimals lets positions that differ only by
                ' floating-point noise still match an end. For example, 0.0000001 rounds to 0 and
                ' pins the left end.
                If Math.Round(fixitySets(P).Length3, 6) = 0 Then
                    WalerLeftEndIsPinned = True
                End If
                If Math.Round(fixitySets(P).Length3, 6) = Math.Round(WalerEndX, 6) Then
                    WalerRightEndIsPinned = True
                End If
            Next

            ' The -2 neighbour value forces a pinned end whatever the fixity positions say.
            If leftWaler = -2 Then
                WalerLeftEndIsPinned = True
            End If
            If rightWaler = -2 Then
                WalerRightEndIsPinned = True
            End If

            ' GetUpperBound gives the last index, so the arrays below hold NodeCount + 1 entries,
            ' one for each station.
            Dim NodeCount As Integer = Results.CoordX.GetUpperBound(0)
            Dim TempWI(NodeCount) As Double
            Dim TempWJ(NodeCount) As Double
            Dim gui(NodeCount) As Double

            For P = 0 To NodeCount
                TempWI(P) = stageResults.WeightI(P)
                TempWJ(P) = stageResults.WeightJ(P)
            Next

            Dim noroff As List(Of Double) = New List(Of Double)
            Dim noBCtownRayl As List(Of Double) = New List(Of Double)
            Dim pnodpBC As List(Of Boolean) = New List(Of Boolean)
            Dim isOnSTAGE As List(Of Boolean) = New List(Of Boolean)
            Dim NodeIsFixed As List(Of Boolean) = New List(Of Boolean)
            Dim NodeIsOnStage As List(Of Boolean) = New List(Of Boolean)

            Dim QCon As Integer

            ' The support list always starts with a node at x = 0, which is the left end of the
            ' waler.
            noroff.Add(0)

            ' With no waler on the left (negative index), the end node is fixed only if it is
            ' pinned, and QCon counts it as an added end. Otherwise the left end is left free.
            If leftWaler < 0 Then
                pnodpBC.Add(WalerLeftEndIsPinned)
                QCon = QCon + 1
            Else
                pnodpBC.Add(False)

            End If

            Dim StartNode As Integer = 0
            ' A fixity set at x = 0 is skipped below because the end node added above already
            ' stands for that position.
            If fixitySets(0).Length3 = 0 Then
                StartNode = 1
            End If

            isOnSTAGE.Add(False)

            ' Every remaining fixity set becomes a fixed support at its Length3 coordinate, in the
            ' order the sets were returned.
            For P = StartNode To fixitySets.Count - 1

                noroff.Add(fixitySets(P).Length3)
                pnodpBC.Add(True)
                isOnSTAGE.Add(False)

            Next

            ' A free right end adds one more unfixed node at the waler's end. A pinned right end
            ' already has a fixity node at that coordinate, so none is added.
            If rightWaler < 0 AndAlso Not WalerRightEndIsPinned Then
                noroff.Add(Results.SpanLength(Results.SpanLength.GetUpperBound(0)))

                QCon = QCon + 1

                pnodpBC.Add(WalerRightEndIsPinned)
                isOnSTAGE.Add(False)

            End If

            Dim Bnpt As Double = 2

            For P = 1 To noroff.Count - 1

                noBCtownRayl.Add(noroff(P - 1))
                NodeIsFixed.Add(pnodpBC(P - 1))
                NodeIsOnStage.Add(isOnSTAGE(P - 1))
                ' Each pair of neighbouring supports gets a free node halfway between them,
                ' because Bnpt is 2. For supports at 0, 3 and 7 the nodes are 0, 1.5, 3, 5 and 7.
                noBCtownRayl.Add((noroff(P - 1) + noroff(P)) / Bnpt)
                NodeIsFixed.Add(False)
                NodeIsOnStage.Add(False)

            Next

            ' The last support closes the node list, since the loop only adds the left node of
            ' each pair.
            noBCtownRayl.Add(noroff(noroff.Count - 1))
            NodeIsFixed.Add(pnodpBC(noroff.Count - 1))
            NodeIsOnStage.Add(isOnSTAGE(noroff.Count - 1))

            Dim r As FEManalysis = New FEManalysis()

            ' Node ids are 1-based and follow the list order. Element P below joins node P to node
            ' P + 1.
            For P = 1 To noBCtownRayl.Count

                r.AddNewNode(noBCtownRayl(P - 1), 0, P) 'x coorav, ux coor, uyav
                If NodeIsFixed(P - 1) Then
                    r.FixNode(P, True, True, False)
                End If

            Next

            For P = 1 To noBCtownRayl.Count - 1

                If NodeIsOnStage(P - 1) Then
                    r.AddNewElements(P, P, P + 1, 1, Return_E(project), Return_I(project), True, False, False)
                Else
                    r.AddNewElements(P, P, P + 1, 1, Return_E(project), Return_I(project), False, False, False)

                End If

            Next

            'NOW go thorugh all the NODAL LOADS FIRST

            For P = 0 To Results.SpanLength.GetUpperBound(0) - 1
                ' Each load segment between stations P and P + 1 is placed on the first element
                ' that contains it. Exit For stops it from being added twice.
                For z As Integer = 1 To noBCtownRayl.Count - 1

                    ' The doubled negations reduce to: the segment starts at or after the element
                    ' start and ends at or before the element end, with both compared after
                    ' rounding to 8 decimals.
                    If (Not Math.Round(Results.SpanLength(P), 8) >= Math.Round(noBCtownRayl(z - 1), 8)) = False And (Not Math.Round(Results.SpanLength(P + 1), 8) <= Math.Round(noBCtownRayl(z), 8)) = False Then

                        r.elementlist(z - 1).AddNodalLoad(Results.SpanLength(P) - noBCtownRayl(z - 1), Results.SpanLength(P + 1) - noBCtownRayl(z - 1),
                                                          -stageResults.WeightI(P), -stageResults.WeightJ(P + 1))

                        Exit For

                    ElseIf Math.Round(Results.SpanLength(P), 8) > Math.Round(noBCtownRayl(z - 1), 8) And Math.Round(Results.SpanLength(P), 8) < Math.Round(noBCtownRayl(z), 8) And Math.Round(Results.SpanLength(P + 1), 8) > Math.Round(noBCtownRayl(z), 8) Then

                        'must split the load here!
                        Dim t As Double = stageResults.WeightI(P) + (stageResults.WeightJ(P + 1) - stageResults.WeightI(P)) * (noBCtownRayl(z) - Results.SpanLength(P)) / (Results.SpanLength(P + 1) - Results.SpanLength(P))

                        ' A segment that crosses the element's right node is split there, with the
                        ' intensity interpolated linearly. For a segment from 1.0 to 2.0 with ends
                        ' 10 and 20, split at 1.5, t = 10 + 10 × 0.5 / 1.0 = 15.
                        r.elementlist(z - 1).AddNodalLoad(Results.SpanLength(P) - noBCtownRayl(z - 1), noBCtownRayl(z) - noBCtownRayl(z - 1),
                                                          -stageResults.WeightI(P), -t)
                        ' The Try absorbs the indexing error that occurs when the crossed node is
                        ' the last one and no element z exists to take the second part.
                        Try
                            r.elementlist(z).AddNodalLoad(0, Results.SpanLength(P + 1) - noBCtownRayl(z), -t, -stageResults.WeightJ(P + 1))

                        Catch ex As Exception

                        End Try

                        Exit For

                    End If

                Next

            Next

            'this quick loop are for any moment loads That may be provided

            For P = 0 To Results.SpanLength.GetUpperBound(0)
                ' Point moments are taken at every station, including the last. A station that
                ' sits on a shared node goes to the left element, because the search exits at the
                ' first match.
                For z As Integer = 1 To noBCtownRayl.Count - 1

                    If (Not Results.SpanLength(P) >= noBCtownRayl(z - 1)) = False And (Not Results.SpanLength(P) <= noBCtownRayl(z)) = False Then

                        ' Stations with zero QL add no moment load but still end the element
                        ' search.
                        If Not stageResults.QL(P) = 0 Then

                            r.elementlist(z - 1).AddMomentLoad(Results.SpanLength(P) - noBCtownRayl(z - 1), -stageResults.QL(P))

                        End If

                        Exit For
                    End If

                Next

            Next

            'brings us to the solution

            If CBool(r.solve()) Then

                ' Deflections read from the solved elements are divided by this value before they
                ' are stored.
                Dim SectionStiff As Single = CSng(project.GeneralInfo.x)

                For P = 0 To gui.GetUpperBound(0)
                    For z As Integer = 1 To noBCtownRayl.Count - 1
                        If Results.SpanLength(P) > noBCtownRayl(z - 1) And Results.SpanLength(P) < noBCtownRayl(z) Then

                            Dim Forces As Single(,) = r.elementlist(z - 1).evaluate(Results.SpanLength(P) - noBCtownRayl(z - 1))

                            stageResults.VI(P) = Forces(2, 1)

                            Dim txm As Single(,) = r.elementlist(z - 1).evaluate(Results.SpanLength(P) - noBCtownRayl(z - 1))

                            stageResults.VJ(P) = txm(2, 1)

                            stageResults.MI(P) = Forces(3, 1)

                            stageResults.MJ(P) = Forces(3, 1)

                            stageResults.DYI(P) = r.elementlist(z - 1).evaluate(Results.SpanLength(P) - noBCtownRayl(z - 1)) / SectionStiff
                            stageResults.DYJ(P) = stageResults.DYI(P)

                        Else

                            ' A station on an element's start node takes its J-side (right-hand)
                            ' values from that element at local offset 0.
                            If Results.SpanLength(P) = noBCtownRayl(z - 1) Then
                                Dim Forces As Single(,) = r.elementlist(z - 1).evaluate(0)

                                stageResults.VJ(P) = Forces(2, 1)
                                stageResults.MJ(P) = Forces(3, 1)
                                stageResults.DYJ(P) = r.elementlist(z - 1).evaluate(0) / SectionStiff

                            End If
                            ' A station on an element's end node takes its I-side values from that
                            ' element. Shear and moment are evaluated at 1e-4 of the local offset,
                            ' and deflection at the full offset.
                            If Results.SpanLength(P) = noBCtownRayl(z) Then

                                Dim mtn As Single(,) = r.elementlist(z - 1).evaluate((10 ^ -4) * (Results.SpanLength(P) - noBCtownRayl(z - 1)))
                                stageResults.VI(P) = mtn(2, 1)
                                stageResults.MI(P) = mtn(3, 1)
                                stageResults.DYI(P) = r.elementlist(z - 1).evaluate(Results.SpanLength(P) - noBCtownRayl(z - 1)) / SectionStiff
                            End If

                        End If
                    Next
                Next

                'Now get the reactions from the SupportsLoad

                Dim ArrayLength As Integer

                ' One reaction slot is reserved for each fixity set, and the slots are filled in
                ' support order.
                ArrayLength = fixitySets.Count - 1

                Dim OriginalReactionArray_HELP(ArrayLength) As Double
                Dim En As Integer

                ' Reactions are read from row 2 × P + 2, which is every second row starting at row
                ' 2. For example, P = 0 reads row 2 and P = 1 reads row 4.
                Dim ModifiedArray As Single(,) = r.ReturnReactions()

                If leftWaler < 0 Then
                    OriginalReactionArray_HELP(En) = 0
                    En = En + 1
                End If

                En = 0

                ' Taken together, these two tests clear QCon whenever rightWaler is negative. Only
                ' a counted left end can then shorten the loop below.
                If leftWaler < 0 And rightWaler < 0 Then
                    QCon = 0
                End If
                If (leftWaler < 0) = False And rightWaler < 0 Then
                    QCon = 0
                End If

                ' The loop covers slots 0 to ArrayLength − QCon. When QCon is 1, the last fixity
                ' slot keeps its default of 0.
                For P = 0 To ArrayLength - QCon
                    OriginalReactionArray_HELP(En) = ModifiedArray(2 * P + 2, 1)

                    En = En + 1
                Next

                ' The reactions are converted before use, in place in the array.
                ' PassLoadToSupportsNew then distributes them over the struts and anchors that
                ' belong to the fixity sets.
                AdjustReactionsToHorizontal(OriginalReactionArray_HELP, project.DesignSections, project.WallPerimeters, project.DesignLoads)

                PassLoadToSupportsNew(walerIndex, fixitySets, project.Struts,
                       OriginalReactionArray_HELP, project.Anchors, project, isFinal)

            Else

                ' When the solver fails, no stage results or reactions are written for this waler.
                MsgBox("FEM model general failure!", MsgBoxStyle.Critical)

            End If


        End Sub

    End Class

End Module
