Imports System.Math

Partial Module WalerAnalysis
    Partial Class Waler

        ''' <summary>
        ''' Builds a beam finite element model of the waler for load case SLC and solves it. Nodes
        ''' sit at each segment boundary from SetWalerBeamFixitySets, which are supported, and at
        ''' pin joints, which are not; the model is loaded from Results.RES(SLC). Shear, moment and
        ''' displacement are written back into Results.RES(SLC), and the end reactions go to
        ''' PassLoadToSupportsNew.
        ''' </summary>
        Private Sub FEM_SolutionWithPinJointsNewTest(ByVal SLC As Integer, ByRef ShowDetails As Boolean,
                                                     ByRef Report As FormulaFormatting.FractionBuilder,
                                                     ByRef WallIndex As Integer,
                                                     ByRef Walers As List(Of NodeTools.Node),
                                                     ByRef Struts As List(Of GeometryHelpers.NodeWithLayers),
                                                     ByRef Perimeter As List(Of WallModel.WallPerimeter),
                                                     ByRef Hydraulic As CountryLookup.ProjectModel,
                                                     ByVal IncludeHydraulicPressureIncrease As Boolean,
                                                     ByRef WalerIndex As Integer, ByRef PerimeterIndex As Integer,
                                                     ByRef HydraulicPressureIncrease As Double,
                                                     ByVal WalerColumnIndex As Integer, ByVal SubstractWiPer As Integer)
            Dim WalerSegments As New List(Of WalerFixity)
            Dim PinJointLocs As New List(Of Double)
            ' WalerSectionType 1 takes its pin joint positions from HYDpinJointLocations; any
            ' other type uses the LocationList field.
            If WalerSectionType = 1 Then
                PinJointLocs = HYDpinJointLocations()
            Else
                PinJointLocs = LocationList
            End If

            Dim pinJointLocationsNL As New List(Of Double)
            ' For this connector setting, extra pin positions are appended to PinJointLocs so they
            ' become nodes. They are also kept in pinJointLocationsNL, which later flags the
            ' matching elements and switches the model to plastic.
            If Hydraulic.Connectors2(WL_Index).v = BinaryResources.GetDouble(8) Then
                pinJointLocationsNL = HYDpinJointLocationsnl(PinJointLocs, Walers, Struts, Perimeter, Hydraulic.Walers, IncludeHydraulicPressureIncrease)
                For r = 0 To pinJointLocationsNL.Count - 1
                    PinJointLocs.Add(pinJointLocationsNL(r))
                Next
                pinJointLocationsNL.Sort()
            End If

            ' Both lists get the same treatment, so the rounded comparison against
            ' pinJointLocationsNL still lines up with nodes built from PinJointLocs.
            If IncludeHydraulicPressureIncrease Then
                GeometryHelpers.ListAddVal(PinJointLocs, HydraulicPressureIncrease)
                GeometryHelpers.ListAddVal(pinJointLocationsNL, HydraulicPressureIncrease)
            End If

            If ShowDetails Then
                Report.Add_SimpleText(PDC_BLANK_STRING)
                Report.Add_SimpleText(SH5 & "SLC: " & SLC)
                Report.Add_SimpleText(SH5 & RL0105)
            End If

            ' The loop below compares each Length3 with the one before it, so segment positions
            ' are taken as ascending along the waler.
            WalerSegments = SetWalerBeamFixitySets(SLC, WallIndex, Hydraulic, IncludeHydraulicPressureIncrease, WalerIndex, PerimeterIndex, HydraulicPressureIncrease, WalerColumnIndex, SubstractWiPer)

            ' WJi is only read for its upper bound, which sets how many result stations are filled
            ' after solving.
            Dim nos As Integer = Results.CoordX.GetUpperBound(0)
            Dim WIi(nos), WIj(nos) As Double
            Dim WJi(nos) As Double
            For s = 0 To nos
                WIi(s) = Results.RES(SLC).WeightI(s)
                WIj(s) = Results.RES(SLC).WeightJ(s)
            Next

            Dim nosW As New List(Of Double)
            Dim nosWW As New List(Of Double)
            Dim FIXW As New List(Of Boolean)
            Dim FIXL As New List(Of Boolean)
            Dim FIXV As New List(Of Boolean)
            Dim FIXM As New List(Of Boolean)

            ' The first node is the waler start. It is supported (FIXW) and carries no pin flag
            ' (FIXL).
            nosW.Add(BinaryResources.GetDouble(8))
            FIXW.Add(True)
            FIXL.Add(False)
            ' For each segment boundary, pins strictly between the previous and current boundary
            ' become unsupported nodes flagged FIXL, appended in the order PinJointLocs holds
            ' them. A pin exactly on the boundary instead flags the supported boundary node.
            ' Example: boundaries 0, 5, 12 with pins at 3 and 12 give nosW 0, 3, 5, 12 with FIXW
            ' T, F, T, T and FIXL F, T, F, T.
            For s = 1 To WalerSegments.Count - 1
                Dim ADDEDPOINT As Boolean = False
                For i = 1 To PinJointLocs.Count
                    If PinJointLocs(i - 1) < WalerSegments(s).Length3 And PinJointLocs(i - 1) > WalerSegments(s - 1).Length3 Then
                        nosW.Add(PinJointLocs(i - 1))
                        FIXW.Add(False)
                        FIXL.Add(True)
                    ElseIf PinJointLocs(i - 1) = WalerSegments(s).Length3 Then
                        ADDEDPOINT = True
                    End If
                Next

                If ADDEDPOINT Then
                    nosW.Add(WalerSegments(s).Length3)
                    FIXW.Add(True)
                    FIXL.Add(True)
                Else
                    nosW.Add(WalerSegments(s).Length3)
                    FIXW.Add(True)
                    FIXL.Add(False)
                End If
            Next

            ' Every span gets an extra node between its two ends, built from their sum, which is
            ' neither supported nor flagged. n nodes become 2n-1, so the example above ends with 7
            ' nodes.
            For s = 1 To nosW.Count - 1
                nosWW.Add(nosW(s - 1))
                FIXV.Add(FIXW(s - 1))
                FIXM.Add(FIXL(s - 1))
                nosWW.Add((nosW(s - 1) + nosW(s)) / BinaryResources.GetDouble(11))
                FIXV.Add(False)
                FIXM.Add(False)
            Next
            ' The loop only pushes the left end of each span, so the last node and its flags are
            ' added here.
            nosWW.Add(nosW(nosW.Count - 1))
            FIXV.Add(FIXW(nosW.Count - 1))
            FIXM.Add(FIXL(nosW.Count - 1))

            '*** check pin joint locations and subdivide beam
            Dim fea_mc As New HelixPile.FEManalysis
            ' The plastic setting is only switched on when the extra pin positions exist.
            If pinJointLocationsNL.Count > 0 Then
                fea_mc.isplastic = True
            End If
            ' FE node numbers start at 1, so node s sits at nosWW(s - 1). Supported positions get
            ' FixNode with the first two flags set.
            For s = 1 To nosWW.Count
                fea_mc.AddNewNode(nosWW(s - 1), 0, s)
                If FIXV(s - 1) Then
                    fea_mc.FixNode(s, True, True, False)
                End If
            Next
            ' Element s joins nodes s and s+1, and the FIXM flag of its left node decides the
            ' first flag. Inserted intermediate nodes never carry FIXM, so only elements starting
            ' at a pin or flagged boundary get it. The last flag is set when that node matches an
            ' extra pin after rounding.
            For s = 1 To nosWW.Count - 1
                If FIXM(s - 1) Then
                    Dim NoPinJointHere As Boolean = True
                    For j = 0 To pinJointLocationsNL.Count - 1
                        If Math.Round(nosWW(s - 1), BinaryResources.GetInt(18)) = Math.Round(pinJointLocationsNL(j), BinaryResources.GetInt(18)) Then
                            NoPinJointHere = False
                        End If
                    Next
                    If NoPinJointHere Then
                        fea_mc.AddNewElements(s, s, s + 1, 1, Return_E(Hydraulic), Return_I(Hydraulic), True, False, False)
                    Else
                        fea_mc.AddNewElements(s, s, s + 1, 1, Return_E(Hydraulic), Return_I(Hydraulic), True, False, True)
                    End If
                Else
                    fea_mc.AddNewElements(s, s, s + 1, 1, Return_E(Hydraulic), Return_I(Hydraulic), False, False, False)
                End If
            Next

            ' Each load strip runs from SpanLength(s) to SpanLength(s+1), with intensity
            ' WeightI(s) to WeightJ(s+1), applied negated in element-local distances. A strip
            ' inside one element is applied whole. One crossing node i is split at the node, using
            ' the linearly interpolated WMid. Example: strip 2 to 4 with 10 to 20 and a node at 3
            ' gives WMid = 10 + 10 * 1 / 2 = 15.
            Dim WMid As Double
            For s = 0 To Results.SpanLength.GetUpperBound(0) - 1
                For i = 1 To nosWW.Count - 1
                    If Results.SpanLength(s) >= nosWW(i - 1) And Results.SpanLength(s + 1) <= nosWW(i) Then
                        fea_mc.elementlist(i - 1).Load_trapez(Results.SpanLength(s) - nosWW(i - 1), Results.SpanLength(s + 1) - nosWW(i - 1), -Results.RES(SLC).WeightI(s), -Results.RES(SLC).WeightJ(s + 1))
                        Exit For
                    ElseIf Results.SpanLength(s) > nosWW(i - 1) And Results.SpanLength(s) * BinaryResources.GetDouble(425) < nosWW(i) And Results.SpanLength(s + 1) > nosWW(i) Then
                        WMid = Results.RES(SLC).WeightI(s) + (Results.RES(SLC).WeightJ(s + 1) - Results.RES(SLC).WeightI(s)) * (nosWW(i) - Results.SpanLength(s)) / (Results.SpanLength(s + 1) - Results.SpanLength(s))
                        fea_mc.elementlist(i - 1).Load_trapez(Results.SpanLength(s) - nosWW(i - 1), nosWW(i) - nosWW(i - 1), -Results.RES(SLC).WeightI(s), -WMid)
                        fea_mc.elementlist(i).Load_trapez(BinaryResources.GetDouble(426), Results.SpanLength(s + 1) - nosWW(i), -WMid, -Results.RES(SLC).WeightJ(s + 1))
                        Exit For
                    End If
                Next
            Next

            ' A point load at a station goes to the first element whose range holds it, so a
            ' station on a shared node loads the element ending there. Stations whose QL equals
            ' the BinaryResources value are skipped.
            For s = 0 To Results.SpanLength.GetUpperBound(0) - 1
                For i = 1 To nosWW.Count - 1
                    If Results.SpanLength(s) >= nosWW(i - 1) And Results.SpanLength(s) <= nosWW(i) Then
                        If Results.RES(SLC).QL(s) = BinaryResources.GetDouble(8) Then
                            Exit For
                        End If
                        fea_mc.elementlist(i - 1).ApplyPointLoadLocal(Results.SpanLength(s) - nosWW(i - 1), -Results.RES(SLC).QL(s))
                        Exit For
                    End If
                Next
            Next

            ' If the solve fails, only the message box is shown, and Results and the supports are
            ' left as they were.
            If fea_mc.solve Then

                ' Displacements read from the elements are divided by this GeneralInfo value
                ' before storing.
                Dim E_CONCR As Single = CSng(Hydraulic.GeneralInfo.x)

                For s = 0 To WJi.GetUpperBound(0)
                    For i = 1 To nosWW.Count - 1
                        If Results.SpanLength(s) > nosWW(i - 1) And Results.SpanLength(s) < nosWW(i) Then
                            Dim VIVJ(,) As Single = fea_mc.elementlist(i - 1).SectionForcesL(Results.SpanLength(s) - nosWW(i - 1))
                            Results.RES(SLC).VI(s) = VIVJ(2, 1)
                            Dim VIJ2(,) As Single = fea_mc.elementlist(i - 1).SectionForcesL(Results.SpanLength(s) - nosWW(i - 1))
                            Results.RES(SLC).VJ(s) = VIJ2(2, 1)
                            Results.RES(SLC).MI(s) = VIVJ(3, 1)
                            Results.RES(SLC).MJ(s) = VIVJ(3, 1)
                            Results.RES(SLC).DYI(s) = CDbl(fea_mc.elementlist(i - 1).DisplacementsInGlobalAxesL(Results.SpanLength(s) - nosWW(i - 1)) / E_CONCR)
                            Results.RES(SLC).DYJ(s) = Results.RES(SLC).DYI(s)
                        Else
                            If Results.SpanLength(s) = nosWW(i - 1) Then
                                Dim VIVJ(,) As Single = fea_mc.elementlist(i - 1).SectionForcesL(BinaryResources.GetDouble(426))
                                Results.RES(SLC).VJ(s) = VIVJ(2, 1)
                                Results.RES(SLC).MJ(s) = VIVJ(3, 1)
                                Results.RES(SLC).DYJ(s) = CDbl(fea_mc.elementlist(i - 1).DisplacementsInGlobalAxesL(BinaryResources.GetDouble(426)) / E_CONCR)
                            End If
                            If Results.SpanLength(s) = nosWW(i) Then
                                Dim VIVJ(,) As Single = fea_mc.elementlist(i - 1).SectionForcesL(BinaryResources.GetDouble(427) * (Results.SpanLength(s) - nosWW(i - 1)))
                                Results.RES(SLC).VI(s) = VIVJ(2, 1)
                                Results.RES(SLC).MI(s) = VIVJ(3, 1)
                                Results.RES(SLC).DYI(s) = CDbl(fea_mc.elementlist(i - 1).DisplacementsInGlobalAxesL(Results.SpanLength(s) - nosWW(i - 1)) / E_CONCR)
                            End If
                        End If
                    Next
                Next

                ' One reaction is taken per WalerSegments entry, from rows 2*s+2, for example rows
                ' 2, 4 and 6 for three segments.
                Dim nosR As Integer = WalerSegments.Count - 1
                Dim ReactionsTemp(nosR) As Double
                Dim Reactions(,) As Single = fea_mc.ReturnReactions
                For s = 0 To nosR
                    ReactionsTemp(s) = Reactions(2 * s + 2, 1)
                Next

                ' Reactions are converted first, then handed with the segment list to
                ' PassLoadToSupportsNew, which relies on their order matching WalerSegments.
                AdjustReactionsToHorizontal(ReactionsTemp, Hydraulic.DesignSections, Hydraulic.WallPerimeters, Hydraulic.DesignLoads)
                PassLoadToSupportsNew(SLC, WalerSegments, Hydraulic.Struts, ReactionsTemp, Hydraulic.Anchors, Hydraulic, False)

            Else
                MsgBox(RL0106, CType(BinaryResources.GetInt(27), MsgBoxStyle))
            End If
        End Sub
    End Class
End Module
