Imports System.Math

Partial Module WalerAnalysis
    Partial Public Class Waler

        Public Const ConnectionOffset As Integer = -4
        ' The index that stands for "none" (as the extended support arrays hold -1 where no anchor
        ' is), and the decimals positions along the waler are compared to.
        Private NotInheritable Class clsGeneral
            Public Const _DefaultIntegerValue As Integer = -1
            Public Const _DefaultDecimalPlaces As Integer = 6
        End Class

        ''' <summary>
        ''' Solves one stage z of the waler as a beam whose supports sit at strut and anchor
        ''' positions. Where an end has no support, a free node is added there. Forces and
        ''' displacements go into WalerResults, and the support reactions are passed on to
        ''' PassLoadToSupports. DoExitAnchor is passed ByVal, so every reassignment below stays
        ''' local.
        ''' </summary>
        Private Sub FEM_SolutionFreeEnds(ByVal z As Integer, ByRef ReportResults As Boolean, ByRef RTB As FormulaFormatting.FractionBuilder, ByRef iR As Integer, ByRef iAstrut As Integer, ByRef IAnchor As Integer, ByRef WalerResults As WalerBeamStageResults, ByRef StageSettings As CountryLookup.ProjectModel, ByVal WalerIsConnected As Boolean, ByRef iStartSpan As Integer, ByRef iEndSpan As Integer, ByRef QL As Double, ByVal DoExitVariable As Integer, ByVal DoExitAnchor As Integer, Optional ByVal IsFinalStage As Boolean = False)
            'at this stage, if excavation exists, then add a support point at level of excavation... 

            Dim i As Integer
            Dim j As Integer
            Dim j1 As Integer
            ' Counts unsupported end nodes added to the model. It is overridden to 1 before
            ' reactions are read whenever IAnchor is negative.
            Dim iFreeEnds As Integer = 0

            If ReportResults Then
                '------------------------------------------------------------------
                'add to report
                '------------------------------------------------------------------
                RTB.Add_SimpleText("")
                RTB.Add_SimpleText("FINITE ELEMENT WALER SOLUTION STAGE " & z)

                RTB.Add_SimpleText("")
                '------------------------------------------------------------------
            End If

            Dim xi() As Double
            Dim iA_Extended() As Integer
            Dim iAv_Extended() As Integer
            Dim iAc_Extended() As Integer

            ' A strut index of 1 or more seeds one-entry arrays coded 2. The value -1 seeds them
            ' coded -1. PositionAllAStrutAnchorWalerExtendedArrays then fills the positions.
            If iAstrut >= 1 Then
                'check if anchor exists
                'anchor exists
                ReDim xi(0)
                ReDim iA_Extended(0)
                ReDim iAv_Extended(0)
                ReDim iAc_Extended(0)
                iA_Extended(0) = 2
            End If

            If iAstrut = clsGeneral._DefaultIntegerValue Then
                'no anchor exists overide
                ReDim xi(0)
                ReDim iA_Extended(0)
                ReDim iAv_Extended(0)
                ReDim iAc_Extended(0)
                iA_Extended(0) = -1
            End If

            ' The last span station is the far end of the waler and is used as the right-hand
            ' support position.
            Dim iExc As Double = Results.SpanLength(Results.SpanLength.GetUpperBound(0))

            PositionAllAStrutAnchorWalerExtendedArrays(StageSettings, z, xi, iA_Extended, iAv_Extended, iR, iAc_Extended, StageSettings.Nodes, StageSettings.Connectors, StageSettings.WallPerimeters, StageSettings.Walers, WalerIsConnected, iExc)
            ' With no anchor at the far end, a far-end entry coded -1 is appended so the right end
            ' still gets a node.
            If IAnchor = clsGeneral._DefaultIntegerValue Then
                DoExitAnchor = xi.GetUpperBound(0) + 1
                ReDim Preserve xi(DoExitAnchor)
                ReDim Preserve iA_Extended(DoExitAnchor)
                ReDim Preserve iAv_Extended(DoExitAnchor)
                ReDim Preserve iAc_Extended(DoExitAnchor)
                xi(DoExitAnchor) = Results.SpanLength(Results.SpanLength.GetUpperBound(0))
                iA_Extended(DoExitAnchor) = -1
            End If



            '******************************
            'is There a support on the left side or right
            '******************************

            Dim is_Left_Fixed As Boolean = False
            Dim is_Right_Fixed As Boolean = False

            ' An end counts as fixed when some support position matches it to six decimals. Codes
            ' of -1 force the matching side fixed regardless.
            For i = 0 To xi.GetUpperBound(0)
                If Math.Round(xi(i), clsGeneral._DefaultDecimalPlaces) = 0 Then
                    is_Left_Fixed = True
                End If
                If Math.Round(xi(i), clsGeneral._DefaultDecimalPlaces) = Math.Round(iExc, clsGeneral._DefaultDecimalPlaces) Then
                    is_Right_Fixed = True
                End If
            Next i
            If iAstrut = clsGeneral._DefaultIntegerValue Then
                is_Left_Fixed = True
            End If
            If IAnchor = clsGeneral._DefaultIntegerValue Then
                is_Right_Fixed = True
            End If

            ' An anchor index of 1 or more appends a far-end entry coded 2. Otherwise DoExitAnchor
            ' just becomes the last index already present.
            If IAnchor >= 1 Then
                DoExitAnchor = xi.GetUpperBound(0) + 1
                ReDim Preserve xi(DoExitAnchor)
                ReDim Preserve iA_Extended(DoExitAnchor)
                ReDim Preserve iAv_Extended(DoExitAnchor)
                ReDim Preserve iAc_Extended(DoExitAnchor)
                xi(DoExitAnchor) = Results.SpanLength(Results.SpanLength.GetUpperBound(0))
                iA_Extended(DoExitAnchor) = 2
            Else
                DoExitAnchor = xi.GetUpperBound(0)
            End If


            Dim iA_Extended2(DoExitAnchor) As Integer
            'sort array ascending
            For i = 0 To xi.GetUpperBound(0) - 1
                ' Exchange sort ascending by position, with the three code arrays swapped
                ' alongside so each index still describes one support. Equal positions are swapped
                ' too, which can change their order.
                For j = i + 1 To xi.GetUpperBound(0)
                    If xi(j) <= xi(i) Then
                        GeometryHelpers.SwapValues(xi(j), xi(i))
                        GeometryHelpers.SwapValues(iA_Extended(j), iA_Extended(i))
                        GeometryHelpers.SwapValues(iAv_Extended(j), iAv_Extended(i))
                        GeometryHelpers.SwapValues(iAc_Extended(j), iAc_Extended(i))
                    End If
                Next j
            Next i
            '******************************


            'get the actual positions that are against an anchor
            For i = 0 To DoExitAnchor
                ' Find_iAtX turns each sorted position into a station index, so supports at the
                ' same station share a value.
                iA_Extended2(i) = Find_iAtX(xi(i))
            Next i
            i = DoExitAnchor
            iA_Extended2(i) = Find_iAtX(xi(i))

            '________________________________________________
            'below i altered the vector to represent disrete x positions on the walersj
            'as a precaution i've kept the same name - iA_extended2 - do as required
            '________________________________________________

            'need to check for repetition
            Dim iA_extended2b(DoExitAnchor) As Integer
            ' A copy is taken so the original indices stay available for grouping once duplicates
            ' are removed.
            For i = 0 To DoExitAnchor
                iA_extended2b(i) = iA_Extended2(i)
            Next i

' When a repeat is found, later entries shift left, the array shrinks by one and scanning restarts
' from the beginning. Example: 3, 7, 7, 9 becomes 3, 7, 9.
nextpoint1:
            Dim iUp As Integer = iA_extended2b.GetUpperBound(0)
            For i = 0 To iUp - 1
                For j = i + 1 To iUp
                    If iA_extended2b(i) = iA_extended2b(j) Then
                        For j1 = j To iUp - 1
                            iA_extended2b(j1) = iA_extended2b(j1 + 1)
                        Next j1
                        ReDim Preserve iA_extended2b(iUp - 1)
                        GoTo nextpoint1
                    End If
                Next j
            Next i


            ' iCounted starts at -1, so after counting it holds the number of extra supports
            ' sharing a station. A station listed twice ends with 1.
            iUp = iA_extended2b.GetUpperBound(0)
            Dim iCounted(iUp) As Integer
            For i = 0 To iUp
                iCounted(i) = -1
            Next i

            Dim xp2(,) As Double
            Dim iARR_Local(,) As Integer
            Dim iARR_Global(,) As Integer

            ' This only runs when duplicates were removed. Row i of xp2, iARR_Local and
            ' iARR_Global lists every original support at unique station i, in columns 0 to iMax.
            ' The single arrays then keep only the first support per station, and DoExitAnchor
            ' shrinks to match. Without duplicates these grids stay unallocated when passed on.
            If iUp < DoExitAnchor Then
                For i = 0 To iUp
                    For j = 0 To DoExitAnchor
                        If iA_extended2b(i) = iA_Extended2(j) Then
                            iCounted(i) += 1
                        End If
                    Next j
                Next i

                Dim iMax As Integer = 0
                For i = 0 To iUp
                    If iCounted(i) > iMax Then
                        iMax = iCounted(i)
                    End If
                Next i

                ReDim xp2(iUp, iMax)
                ReDim iARR_Local(iUp, iMax)
                ReDim iARR_Global(iUp, iMax)
                For i = 0 To iUp
                    j = 0
                    For j1 = 0 To DoExitAnchor
                        If iA_extended2b(i) = iA_Extended2(j1) Then
                            xp2(i, j) = iAc_Extended(j1)
                            iARR_Local(i, j) = iA_Extended(j1)
                            iARR_Global(i, j) = iAv_Extended(j1)
                            j += 1
                        End If
                    Next j1
                Next i


                ReDim iA_Extended2(iUp)
                ReDim iAc_Extended(iUp)
                ReDim iA_Extended(iUp)
                ReDim iAv_Extended(iUp)
                For i = 0 To iUp
                    iA_Extended2(i) = iA_extended2b(i)
                    iAc_Extended(i) = CInt(xp2(i, 0))
                    iA_Extended(i) = iARR_Local(i, 0)
                    iAv_Extended(i) = iARR_Global(i, 0)
                Next
                DoExitAnchor = iUp
            End If


            '*************************************************************************************************
            'CREATE FEM MODEL
            '*************************************************************************************************

            Dim ni As Integer = Results.CoordX.GetUpperBound(0)
            ' dYi only sets how many result stations are filled after solving.
            Dim dYi(ni) As Double

            Dim Wi(ni) As Double
            Dim Wj(ni) As Double

            For i = 0 To ni
                Wi(i) = WalerResults.WeightI(i)
                Wj(i) = WalerResults.WeightJ(i)
            Next i

            ' iL keeps the final support count so the reaction array is sized to it.
            Dim iL = DoExitAnchor
            Dim NodeP As New List(Of Double)
            Dim NodeD As New List(Of Double)
            Dim WalerNode As New List(Of Boolean)
            Dim ElementWaler As New List(Of Boolean)
            Dim NodeSupport As New List(Of Boolean)
            Dim ElementSupports As New List(Of Boolean)


            ' The model always starts with a node at 0.
            NodeP.Add(0)

            'node elevation
            If iAstrut < 0 Then
                ' Without a strut, the start node is supported only if some support position was
                ' found at 0, and it counts as a free end.
                WalerNode.Add(is_Left_Fixed)
                iFreeEnds += 1
            Else
                WalerNode.Add(True)
            End If


            'element elevation
            Dim ix As Integer = 0
            ' A support at 0 is already covered by the start node, so it is skipped to avoid a
            ' zero-length element.
            If xi(0) = 0 Then
                ix = 1
            End If
            ElementWaler.Add(False)

            ' Each remaining support position becomes a supported node. Every ElementWaler entry
            ' is False, so all elements are built with their first flag off.
            For i = ix To xi.Length - 1
                NodeP.Add(xi(i))
                WalerNode.Add(True)
                ElementWaler.Add(False)
            Next i
            ' With a negative anchor code and nothing at the far end, an unsupported far-end node
            ' is added so the cantilever part carries its load.
            If IAnchor < 0 Then
                If Not is_Right_Fixed Then
                    NodeP.Add(Results.SpanLength(Results.SpanLength.GetUpperBound(0)))
                    iFreeEnds += 1
                    WalerNode.Add(is_Right_Fixed)
                    ElementWaler.Add(False)
                End If
            End If

            ' Every span gets an unsupported node at its midpoint. Supports at 0, 4 and 10 give
            ' nodes 0, 2, 4, 7 and 10, and only the original positions are fixed.
            For i = 1 To NodeP.Count - 1
                NodeD.Add(NodeP(i - 1))
                NodeSupport.Add(WalerNode(i - 1))
                ElementSupports.Add(ElementWaler(i - 1))
                NodeD.Add((NodeP(i - 1) + NodeP(i)) / 2)
                NodeSupport.Add(False)
                ElementSupports.Add(False)
            Next i
            NodeD.Add(NodeP(NodeP.Count - 1))
            NodeSupport.Add(WalerNode(NodeP.Count - 1))
            ElementSupports.Add(ElementWaler(NodeP.Count - 1))

            'define
            'assigning
            Dim FEM As New FEManalysis


            ' FE node numbers start at 1, so node i sits at NodeD(i - 1).
            For i = 1 To NodeD.Count

                FEM.AddNewNode(NodeD(i - 1), 0, i)
                If NodeSupport(i - 1) = True Then
                    FEM.FixNode(i, True, True, False)
                End If

            Next i


            For i = 1 To NodeD.Count - 1
                If ElementSupports(i - 1) = True Then
                    FEM.AddNewElements(i, i, i + 1, 1, Return_E(StageSettings), Return_I(StageSettings), True, False, False)
                Else
                    FEM.AddNewElements(i, i, i + 1, 1, Return_E(StageSettings), Return_I(StageSettings), False, False, False)
                End If
            Next i


            'add the soil reactions to the nodes
            Dim wInterp As Double
            ' The soil and water strip from SpanLength(i) to SpanLength(i+1) runs from WeightI(i)
            ' to WeightJ(i+1) and is applied negated in element-local distances. Example: strip 2
            ' to 4 with 10 to 20 and a node at 3 gives wInterp 15. The first element gets 10 to 15
            ' up to its end, and the next gets 15 to 20 from 0 to 1.
            For i = 0 To Results.SpanLength.GetUpperBound(0) - 1

                For j = 1 To NodeD.Count - 1
                    If Math.Round(Results.SpanLength(i), 16) >= Math.Round(NodeD(j - 1), 16) And Math.Round(Results.SpanLength(i + 1), 16) <= Math.Round(NodeD(j), 16) Then
                        'soil and water
                        FEM.elementlist(j - 1).fixmember_InterpolateDistributedLoad(Results.SpanLength(i) - NodeD(j - 1), Results.SpanLength(i + 1) - NodeD(j - 1), -WalerResults.WeightI(i), -WalerResults.WeightJ(i + 1))
                        Exit For
                    End If
                    If Math.Round(Results.SpanLength(i), 16) > Math.Round(NodeD(j - 1), 16) And Math.Round(Results.SpanLength(i), 16) < Math.Round(NodeD(j), 16) And Math.Round(Results.SpanLength(i + 1), 16) > Math.Round(NodeD(j), 16) Then
                        'load spans two elements
                        wInterp = WalerResults.WeightI(i) + (WalerResults.WeightJ(i + 1) - WalerResults.WeightI(i)) * (NodeD(j) - Results.SpanLength(i)) / (Results.SpanLength(i + 1) - Results.SpanLength(i))
                        FEM.elementlist(j - 1).fixmember_InterpolateDistributedLoad(Results.SpanLength(i) - NodeD(j - 1), NodeD(j) - NodeD(j - 1), -WalerResults.WeightI(i), -wInterp)
                        Try
                            FEM.elementlist(j).fixmember_InterpolateDistributedLoad(0, Results.SpanLength(i + 1) - NodeD(j), -wInterp, -WalerResults.WeightJ(i + 1))
                        Catch ex As Exception
                        End Try
                        Exit For
                    End If
                Next j


            Next i


            ' Unlike the strips, point loads are checked at every station including the last. Each
            ' goes to the first element whose range holds it, and zero loads are skipped.
            For i = 0 To Results.SpanLength.GetUpperBound(0)

                For j = 1 To NodeD.Count - 1
                    If Results.SpanLength(i) >= NodeD(j - 1) And Results.SpanLength(i) <= NodeD(j) Then
                        If WalerResults.QL(i) = 0 Then
                            Exit For
                        End If
                        FEM.elementlist(j - 1).fixmember_ConcentratedLoad(Results.SpanLength(i) - NodeD(j - 1), -WalerResults.QL(i))
                        Exit For
                    End If
                Next j

            Next i

            'FEM solve
            If FEM.solve Then
                'travel up element list and extract results
                Dim xp1 As Single = StageSettings.GeneralInfo.x

                For i = 0 To dYi.GetUpperBound(0)
                    For j = 1 To NodeD.Count - 1
                        If Results.SpanLength(i) > NodeD(j - 1) And Results.SpanLength(i) < NodeD(j) Then
                            Dim dy(,) As Single = FEM.elementlist(j - 1).returnresults_memberforces(Results.SpanLength(i) - NodeD(j - 1))
                            WalerResults.VI(i) = dy(2, 1)
                            Dim dgy(,) As Single = FEM.elementlist(j - 1).returnresults_memberdisp(Results.SpanLength(i) - NodeD(j - 1))
                            WalerResults.VJ(i) = dgy(2, 1)

                            WalerResults.MI(i) = dy(3, 1)
                            WalerResults.MJ(i) = dy(3, 1)
                            WalerResults.DYI(i) = FEM.elementlist(j - 1).return_element_length(Results.SpanLength(i) - NodeD(j - 1)) / xp1
                            WalerResults.DYJ(i) = WalerResults.DYI(i)
                        Else
                            If Results.SpanLength(i) = NodeD(j - 1) Then
                                Dim dgy(,) As Single = FEM.elementlist(j - 1).returnresults_memberdisp(0)
                                WalerResults.VJ(i) = dgy(2, 1)
                                WalerResults.MJ(i) = dgy(3, 1)
                                WalerResults.DYJ(i) = FEM.elementlist(j - 1).return_element_length(0) / xp1
                            End If
                            If Results.SpanLength(i) = NodeD(j) Then
                                Dim dy(,) As Single = FEM.elementlist(j - 1).returnresults_memberdisp(Results.SpanLength(i) - NodeD(j - 1))
                                WalerResults.VI(i) = dy(2, 1)
                                WalerResults.MI(i) = dy(3, 1)
                                WalerResults.DYI(i) = FEM.elementlist(j - 1).return_element_length(Results.SpanLength(i) - NodeD(j - 1)) / xp1
                            End If
                        End If
                    Next j
                Next i

                'get anchor (reaction) load
                Dim Ri(iL) As Double
                ' Reactions are read by row 2*i+2 of the returned array, column 1.
                Dim Reactions(-1, -1) As Single
                Reactions = FEM.ReturnReactions

                Dim i0 As Integer = 0

                ' Without a strut, Ri(0) stays zero. Since i0 is then forced to 1, Ri(0) is never
                ' filled from the solver in any case.
                If iAstrut < 0 Then
                    Ri(i0) = 0 'positive is compression for result reporting purposes only
                    i0 += 1
                End If
                'always...
                i0 = 1
                ' Whenever the anchor code is negative, exactly one free end is assumed, whatever
                ' was counted while building nodes.
                If iAstrut < 0 And IAnchor < 0 Then
                    iFreeEnds = 1
                End If
                If iAstrut >= 0 And IAnchor < 0 Then
                    iFreeEnds = 1
                End If

                ' Rows 2, 4, 6 and so on fill Ri from index 1. Example: iL = 3 and iFreeEnds = 1
                ' copy rows 2, 4 and 6 into Ri(1) to Ri(3).
                For i = 0 To iL - iFreeEnds
                    Ri(i0) = Reactions(2 * i + 2, 1)
                    i0 += 1
                Next i

                ' The grouping grids go along with the reactions, so supports that shared a
                ' station can split the load at that station.
                AdjustReactionsToHorizontal(Ri, StageSettings.DesignSections, StageSettings.WallPerimeters, StageSettings.DesignLoads)
                PassLoadToSupports(z, iAc_Extended, iA_Extended, iAv_Extended, iCounted, xp2, iARR_Local, iARR_Global, StageSettings.Struts, Ri, StageSettings.Anchors, StageSettings, IsFinalStage)

            Else
                ' When the solve fails, WalerResults keeps the values it had, and nothing is
                ' passed to the supports.
                MsgBox("ERROR - Model cannot be solved - Check Model Boundary Conditions and Excavation Level ", vbOKOnly + vbExclamation)
            End If


        End Sub


    End Class
End Module
