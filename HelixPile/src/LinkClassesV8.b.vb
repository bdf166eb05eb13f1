' Works out, for one waler beam, the angles at which its two ends meet the neighbouring walers,
' and the shifted end points that go with them. SetStartEndAngles branches on the beam's section
' type and then on the type of its dock node. For each end it loads the connected waler from the
' project, that waler's start and end nodes, both plan angles and the plan widths. The connection
' type then picks a correction. One kind intersects a line offset along the neighbour waler with
' the beam's own line; the other slides the end point along the beam by a width times the tangent
' or sine of the relative angle. Numeric constants are read from BinaryResources by index, and the
' end points are worked on as clones until the result is copied back.
Partial Module WalerAnalysis
    Partial Public Class Waler

        Public Const FixityFree As Integer = 0

        Public Const PinNone As Integer = 0

        ''' <summary>
        ''' Computes the start and end angles of the beam from the plan widths of its start and end walers and the connection types to them, and optionally moves the beam's end nodes.
        ''' </summary>
        Public Sub SetStartEndAngles(
                                     ByRef Dock_Nodes As List(Of WaleSectionModule.WaleSection),
                                     ByRef TPointUPP As NodeTools.Node,
                                     ByRef TPointBPP As NodeTools.Node,
                                     ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2,
                                     ByRef JackBeams As List(Of BeamJackModule.JackBeam),
                                     ByRef thisPRoject As CountryLookup.ProjectModel,
                                     ByRef StartAng As Double,
                                     ByRef EndAng As Double,
                                     ByVal ApplyNodeChanges As Boolean)

            ' Both outputs are given the resource double at index 8 before the Try. The caller
            ' therefore gets defined values even when no branch matches or an exception is
            ' swallowed below.
            StartAng = BinaryResources.GetDouble(8)
            EndAng = BinaryResources.GetDouble(8)

            Dim Potato As Boolean = BinaryResources.GetInt(1) <> 0

            Try
                ' Only section types 0 and 2 have branches. For any other value the outputs keep
                ' the initial values set above and the nodes are not touched.
                Select Case WalerSectionType

                    Case 0
                        ' The first case handles dock-node type 0, where the beam is sized with
                        ' Return_MyPlanWidth. The second case is keyed on resource integer 0 and
                        ' uses the wall-based NoCapEffect widths.
                        Select Case Dock_Nodes(WL_Index).Type
                            Case 0
                                ' StartAng2 and EndAng2 collect the angles for each end. They are
                                ' copied into the ByRef outputs only at the end, so a skipped end
                                ' keeps its initial value.
                                Dim StartAng2, EndAng2 As Double

                                '========CALCULATE START ANG ===========================
                                StartAng2 = BinaryResources.GetDouble(8)
                                EndAng2 = BinaryResources.GetDouble(8)
                                Dim TBottomPUP, TBottomPLAC As NodeTools.Node
                                ' The end points are cloned so the corrections can move TBottomPUP
                                ' and TBottomPLAC freely. The caller's nodes change only in the
                                ' ApplyNodeChanges step below.
                                TBottomPUP = TPointUPP.Clone(BinaryResources.GetInt(1) <> 0)
                                TBottomPLAC = TPointBPP.Clone(BinaryResources.GetInt(1) <> 0)

                                ' The start correction runs only when StartWalerIndex is at least
                                ' resource integer 1 and the connection type exceeds it. Otherwise
                                ' control jumps to the end-angle block and StartAng2 keeps its
                                ' initial value.
                                If Not (Me.StartWalerIndex >= BinaryResources.GetInt(1) AndAlso Me.ConnectionTypeToStartWaler > BinaryResources.GetInt(1)) Then GoTo SkipStartCorrection

                                Dim thisStartwalerObject As Waler
                                Dim thisWalerStartEndPP As List(Of NodeTools.Node)
                                ' The start waler comes from the project's waler list. Its own
                                ' start and end nodes give the line that this beam's start must
                                ' meet.
                                thisStartwalerObject = Me.GetStartWaler(thisPRoject.Walers, BinaryResources.GetInt(0) <> 0)
                                thisWalerStartEndPP = New List(Of NodeTools.Node)
                                thisWalerStartEndPP = thisStartwalerObject.GetStartEndNodes(thisPRoject.Nodes,
                                                                                            thisPRoject.Connectors,
                                                                                            thisPRoject.WallPerimeters,
                                                                                            thisPRoject.Walers,
                                                                                            BinaryResources.GetInt(0) <> 0)

                                Dim Ang_NonRotatedBeam, Ang_RotatedWaler As Double
                                ' Both angles come from FindAnglefromX. The beam angle runs from
                                ' TPointUPP to TPointBPP, and the waler angle runs from the node
                                ' at resource index 1 to the node at resource index 0 of the
                                ' neighbour's list.
                                Ang_NonRotatedBeam = GeometryHelpers.FindAnglefromX(TPointUPP, TPointBPP)
                                Ang_RotatedWaler = GeometryHelpers.FindAnglefromX(thisWalerStartEndPP(BinaryResources.GetInt(1)), thisWalerStartEndPP(BinaryResources.GetInt(0)))
                                ' dispp is the neighbour waler's own plan width, used below to
                                ' offset a point off the neighbour's line.
                                Dim dispp As Double = thisStartwalerObject.Return_MyPlanWidth(Dock_Nodes, thisPRoject.Connectors2, thisStartwalerObject.WL_Index, thisPRoject, BinaryResources.GetInt(0) <> 0)

                                Dim StartAllignedWithStartWaler As Boolean
                                ' dW is this beam's plan width, computed on Me but with the
                                ' neighbour's WL_Index. It scales the slide distances and bounds
                                ' the intersection check further down.
                                Dim dW As Double = Return_MyPlanWidth(Dock_Nodes, thisPRoject.Connectors2, thisStartwalerObject.WL_Index, thisPRoject, BinaryResources.GetInt(0) <> 0)
                                ' When ExtendWalerStartType is 0, the flag is set only if
                                ' TPointBPP matches the neighbour's node at index 1 after rounding
                                ' both X and Y to resource-integer-2 digits. Any other extend type
                                ' sets it without the check. If nothing sets it, the flag stays
                                ' False.
                                If ExtendWalerStartType = 0 Then
                                    If Math.Round(TPointBPP.X, BinaryResources.GetInt(2)) = Math.Round(thisWalerStartEndPP(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2)) And Math.Round(TPointBPP.Y, BinaryResources.GetInt(2)) = Math.Round(thisWalerStartEndPP(BinaryResources.GetInt(1)).Y, BinaryResources.GetInt(2)) Then
                                        StartAllignedWithStartWaler = (BinaryResources.GetInt(0) And &HFF) <> 0
                                    End If
                                Else
                                    StartAllignedWithStartWaler = (BinaryResources.GetInt(0) And &HFF) <> 0
                                End If

                                ' Connection types are matched as offsets from resource integer 0:
                                ' the base value, plus 1, and plus 2. A type that matches none of
                                ' them leaves TBottomPUP and StartAng2 unchanged.
                                Select Case Me.ConnectionTypeToStartWaler
                                    Case BinaryResources.GetInt(0)
                                        Dim NewPrimeNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                                        If StartAllignedWithStartWaler Then
                                            Dim Alpha_Prime As Boolean = BinaryResources.GetInt(1) <> 0
                                            ' The neighbour's node is offset by its plan width in
                                            ' the direction of the waler angle minus resource
                                            ' double 12. That gives a point on the line parallel
                                            ' to the neighbour, which is then intersected with the
                                            ' beam.
                                            NewPrimeNode = GeometryHelpers.OffSetNodeObj(thisWalerStartEndPP(BinaryResources.GetInt(1)), dispp, Ang_RotatedWaler - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                            ' When both neighbour nodes share an X, the tangent of
                                            ' the waler angle is unbounded. The flag passed to
                                            ' LinesInfiniteIntersect is switched for that case.
                                            If thisWalerStartEndPP(BinaryResources.GetInt(1)).X = thisWalerStartEndPP(BinaryResources.GetInt(0)).X Then
                                                Alpha_Prime = BinaryResources.GetInt(0) <> 0
                                            End If
                                            ' The intersection of the offset waler line with the
                                            ' beam line through TPointUPP is written straight into
                                            ' TBottomPUP's X and Y. The return value is not
                                            ' checked on this path.
                                            GeometryHelpers.LinesInfiniteIntersect(NewPrimeNode.X, NewPrimeNode.Y, Math.Tan(Ang_RotatedWaler), Alpha_Prime, TPointUPP.X, TPointUPP.Y, Math.Tan(Ang_NonRotatedBeam), TBottomPUP.X, TBottomPUP.Y)
                                        Else
                                            Dim CheckIntersection As Boolean = (BinaryResources.GetInt(0) And &HFF) <> 0
                                            If Me.ConnectionTypeToStartWaler = BinaryResources.GetInt(0) Then
                                                ' The angle-and-slide step runs only when the
                                                ' neighbour's own connection type at its end matches
                                                ' this connection type. Only then is
                                                ' CheckIntersection changed by this step.
                                                If thisPRoject.Walers(StartWalerIndex).ConnectionTypeToEndWaler = BinaryResources.GetInt(0) Then

                                                    ' StartAng2 is the beam angle plus resource double
                                                    ' 14 minus the waler angle. shox then scales dW by
                                                    ' the tangent of that relative angle and by resource
                                                    ' double 392.
                                                    StartAng2 = Ang_NonRotatedBeam + BinaryResources.GetDouble(14) - Ang_RotatedWaler
                                                    CheckIntersection = (BinaryResources.GetInt(1) And &HFF) <> 0
                                                    Dim shox As Double = BinaryResources.GetDouble(392) * dW * Math.Tan(StartAng2)

                                                    ' When the rounded absolute sine equals resource
                                                    ' double 9, both the angle and the slide are reset
                                                    ' to the resource double 8 value. This keeps the
                                                    ' tangent near that case from producing an extreme
                                                    ' slide.
                                                    If Math.Round(Math.Abs(Math.Sin(StartAng2)), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(9) Then
                                                        StartAng2 = BinaryResources.GetDouble(8)
                                                        shox = BinaryResources.GetDouble(8)
                                                    End If

                                                    ' The slide moves the start point along the beam's
                                                    ' own direction, starting from the original
                                                    ' TPointUPP rather than from any earlier corrected
                                                    ' point.
                                                    TBottomPUP = GeometryHelpers.OffSetNodeObj(TPointUPP, shox, Ang_NonRotatedBeam, BinaryResources.GetDouble(8))
                                                End If
                                            End If

                                            Dim Alpha_PrimePrime As Boolean = BinaryResources.GetInt(1) <> 0
                                            ' With CheckIntersection cleared, the code skips the
                                            ' intersection refinement below and keeps whatever
                                            ' TBottomPUP the slide step produced.
                                            If Not CheckIntersection Then GoTo SkipStartCorrection

                                            ' On the non-aligned path the offset starts from the
                                            ' neighbour's node at index 0 instead of index 1, so
                                            ' the line is anchored at the other end of the
                                            ' neighbour.
                                            NewPrimeNode = GeometryHelpers.OffSetNodeObj(thisWalerStartEndPP(BinaryResources.GetInt(0)), dispp, Ang_RotatedWaler - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))

                                            If thisWalerStartEndPP(BinaryResources.GetInt(1)).X = thisWalerStartEndPP(BinaryResources.GetInt(0)).X Then
                                                Alpha_PrimePrime = BinaryResources.GetInt(0) <> 0
                                            End If
                                            Dim NewBasePrime As NodeTools.Node = TBottomPUP.Clone(BinaryResources.GetInt(1) <> 0)

                                            If GeometryHelpers.LinesInfiniteIntersect(NewPrimeNode.X, NewPrimeNode.Y, Math.Tan(Ang_RotatedWaler), Alpha_PrimePrime, TPointUPP.X, TPointUPP.Y, Math.Tan(Ang_NonRotatedBeam), NewBasePrime.X, NewBasePrime.Y) Then
                                                ' The intersection replaces the slid point only if
                                                ' it lies within dW of it in plan. For example, with
                                                ' dW = 0.6, a point 0.4 away is taken and a point
                                                ' 0.8 away is discarded.
                                                If GeometryHelpers.Node_DistancePlan(NewBasePrime, TBottomPUP) <= dW Then
                                                    TBottomPUP = NewBasePrime.Clone(BinaryResources.GetInt(1) <> 0)
                                                End If

                                            End If
                                        End If
                                    Case BinaryResources.GetInt(0) + 1
                                        ' StartAng2 is first set to a weighted sum of the two
                                        ' angles plus resource double 14. It is then restated
                                        ' relative to the beam angle, so the value stored is the
                                        ' beam's angle against that combined direction.
                                        StartAng2 = BinaryResources.GetDouble(17) * (Ang_NonRotatedBeam + Ang_RotatedWaler) + BinaryResources.GetDouble(14)
                                        StartAng2 = Ang_NonRotatedBeam + BinaryResources.GetDouble(14) - StartAng2
                                        ' The slide uses resource double 392 times dW times the
                                        ' tangent of the derived angle, applied along the beam
                                        ' from TPointUPP.
                                        Dim shox As Double = BinaryResources.GetDouble(392) * dW * Math.Tan(StartAng2)
                                        TBottomPUP = GeometryHelpers.OffSetNodeObj(TPointUPP, shox, Ang_NonRotatedBeam, BinaryResources.GetDouble(8))

                                    Case BinaryResources.GetInt(0) + 2
                                        Dim offDist As Double
                                        ' For this type the relative angle is the beam angle minus
                                        ' resource double 12 minus the waler angle. The slide
                                        ' scales dW by its sine instead of its tangent.
                                        StartAng2 = Ang_NonRotatedBeam - BinaryResources.GetDouble(12) - Ang_RotatedWaler
                                        offDist = BinaryResources.GetDouble(17) * dW * Math.Sin(StartAng2)
                                        TBottomPUP = GeometryHelpers.OffSetNodeObj(TPointUPP, offDist, Ang_NonRotatedBeam, BinaryResources.GetDouble(8))
                                End Select

SkipStartCorrection:


                                '========CALCULATE END ANG ===========================
                                If Not (Me.EndWalerIndex >= BinaryResources.GetInt(1) AndAlso Me.ConnectionTypeToEndWaler > BinaryResources.GetInt(1)) Then GoTo SkipEndCorrection

                                Dim thisEndwalerObject As Waler
                                Dim thisWalerEndEndPP As List(Of NodeTools.Node)
                                thisEndwalerObject = Me.GetEndWaler(thisPRoject.Walers, BinaryResources.GetInt(0) <> 0)
                                thisWalerEndEndPP = New List(Of NodeTools.Node)
                                thisWalerEndEndPP = thisEndwalerObject.GetStartEndNodes(thisPRoject.Nodes, thisPRoject.Connectors, thisPRoject.WallPerimeters, thisPRoject.Walers, BinaryResources.GetInt(0) <> 0)

                                Dim Ang_ConNonRotatedBeam, Ang_ConRotatedWaler As Double
                                ' The beam angle is recomputed from the untouched TPointUPP and
                                ' TPointBPP, so a start correction applied to TBottomPUP does not
                                ' change it.
                                Ang_ConNonRotatedBeam = GeometryHelpers.FindAnglefromX(TPointUPP, TPointBPP)
                                Ang_ConRotatedWaler = GeometryHelpers.FindAnglefromX(thisWalerEndEndPP(BinaryResources.GetInt(1)), thisWalerEndEndPP(BinaryResources.GetInt(0)))
                                Dim displp As Double = thisEndwalerObject.Return_MyPlanWidth(Dock_Nodes, thisPRoject.Connectors2, thisEndwalerObject.WL_Index, thisPRoject, BinaryResources.GetInt(0) <> 0)
                                Dim AllignedWithEndWaler As Boolean
                                Dim wdW As Double = Return_MyPlanWidth(Dock_Nodes, thisPRoject.Connectors2, thisEndwalerObject.WL_Index, thisPRoject, BinaryResources.GetInt(0) <> 0)
                                ' Unlike the start end, this alignment test ignores
                                ' ExtendWalerStartType. It only compares TPointBPP with the end
                                ' neighbour's node at index 1 after rounding.
                                If Math.Round(TPointBPP.X, BinaryResources.GetInt(2)) = Math.Round(thisWalerEndEndPP(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2)) And Math.Round(TPointBPP.Y, BinaryResources.GetInt(2)) = Math.Round(thisWalerEndEndPP(BinaryResources.GetInt(1)).Y, BinaryResources.GetInt(2)) Then
                                    AllignedWithEndWaler = (BinaryResources.GetInt(0) And &HFF) <> 0
                                End If

                                Select Case Me.ConnectionTypeToEndWaler
                                    Case BinaryResources.GetInt(0)
                                        Dim NewPrimeNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                                        If AllignedWithEndWaler Then
                                            Dim Sigma_PrimePrime As Boolean = BinaryResources.GetInt(1) <> 0
                                            NewPrimeNode = GeometryHelpers.OffSetNodeObj(thisWalerEndEndPP(BinaryResources.GetInt(1)), displp, Ang_ConRotatedWaler - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                            If thisWalerEndEndPP(BinaryResources.GetInt(1)).X = thisWalerEndEndPP(BinaryResources.GetInt(0)).X Then
                                                Sigma_PrimePrime = BinaryResources.GetInt(0) <> 0
                                            End If
                                            ' The intersection is written into TBottomPLAC,
                                            ' replacing the clone of TPointBPP. The line used for
                                            ' the beam still passes through TPointUPP.
                                            GeometryHelpers.LinesInfiniteIntersect(NewPrimeNode.X, NewPrimeNode.Y, Math.Tan(Ang_ConRotatedWaler), Sigma_PrimePrime, TPointUPP.X, TPointUPP.Y, Math.Tan(Ang_ConNonRotatedBeam), TBottomPLAC.X, TBottomPLAC.Y)

                                            ' After intersecting, the aligned path also derives
                                            ' EndAng2 and a tangent slide scaled by resource
                                            ' double 392 and this beam's width wdW.
                                            EndAng2 = Ang_ConNonRotatedBeam + BinaryResources.GetDouble(14) - Ang_ConRotatedWaler
                                            Dim shox As Double = BinaryResources.GetDouble(392) * wdW * Math.Tan(EndAng2)

                                            If Math.Round(Math.Abs(Math.Sin(EndAng2)), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(9) Then
                                                EndAng2 = BinaryResources.GetDouble(8)
                                                shox = BinaryResources.GetDouble(8)
                                            End If

                                            ' A zero-like slide jumps straight to the output step.
                                            ' TBottomPLAC then keeps the intersection point, and
                                            ' EndAng2 keeps whatever the previous step left in it.
                                            If shox = BinaryResources.GetDouble(8) Then GoTo SkipEndCorrection

                                            ' The slide is applied from the intersected
                                            ' TBottomPLAC, not from TPointBPP, so the two moves
                                            ' add up along the beam.
                                            TBottomPLAC = GeometryHelpers.OffSetNodeObj(TBottomPLAC, shox, Ang_ConNonRotatedBeam, BinaryResources.GetDouble(8))

                                        Else

                                            Dim Sigma_PrimePrime As Boolean = BinaryResources.GetInt(1) <> 0
                                            ' The non-aligned path offsets from the neighbour's
                                            ' node at index 0 and only intersects. EndAng2 stays
                                            ' at its initial value here.
                                            NewPrimeNode = GeometryHelpers.OffSetNodeObj(thisWalerEndEndPP(BinaryResources.GetInt(0)), displp, Ang_ConRotatedWaler - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                            If thisWalerEndEndPP(BinaryResources.GetInt(1)).X = thisWalerEndEndPP(BinaryResources.GetInt(0)).X Then
                                                Sigma_PrimePrime = BinaryResources.GetInt(0) <> 0
                                            End If

                                            GeometryHelpers.LinesInfiniteIntersect(NewPrimeNode.X, NewPrimeNode.Y, Math.Tan(Ang_ConRotatedWaler), Sigma_PrimePrime, TPointUPP.X, TPointUPP.Y, Math.Tan(Ang_ConNonRotatedBeam), TBottomPLAC.X, TBottomPLAC.Y)
                                        End If

                                    Case BinaryResources.GetInt(0) + 1
                                        ' The end-side combination adds resource double 10 to the
                                        ' two angles and scales by resource double 17. It is then
                                        ' restated against the beam angle plus resource double 12,
                                        ' a different pair from the start side's constants.
                                        EndAng2 = (Ang_ConNonRotatedBeam + BinaryResources.GetDouble(10) + Ang_ConRotatedWaler) * BinaryResources.GetDouble(17)
                                        EndAng2 = Ang_ConNonRotatedBeam + BinaryResources.GetDouble(12) - EndAng2

                                        Dim shox As Double = BinaryResources.GetDouble(17) * wdW * Math.Tan(EndAng2)

                                        ' The slide is negated and applied from TPointBPP, so for
                                        ' the same shox sign it moves the end point the other way
                                        ' from the start-side slide.
                                        TBottomPLAC = GeometryHelpers.OffSetNodeObj(TPointBPP, -shox, Ang_ConNonRotatedBeam, BinaryResources.GetDouble(8))

                                    Case BinaryResources.GetInt(0) + 2
                                        Dim offDist As Double
                                        EndAng2 = Ang_ConNonRotatedBeam - BinaryResources.GetDouble(12) - Ang_ConRotatedWaler
                                        offDist = BinaryResources.GetDouble(17) * wdW * Math.Sin(EndAng2)
                                        ' As on the start side, this type uses the sine of the
                                        ' relative angle. The negated offset is applied from
                                        ' TPointBPP.
                                        TBottomPLAC = GeometryHelpers.OffSetNodeObj(TPointBPP, -offDist, Ang_ConNonRotatedBeam, BinaryResources.GetDouble(8))

                                End Select

SkipEndCorrection:


                                ' Angles are always returned for this dock type. The nodes are
                                ' overwritten with clones only when ApplyNodeChanges is set, so
                                ' the caller can preview angles without moving the beam.
                                StartAng = StartAng2
                                EndAng = EndAng2
                                If ApplyNodeChanges Then
                                    TPointUPP = TBottomPUP.Clone(BinaryResources.GetInt(1) <> 0)
                                    TPointBPP = TBottomPLAC.Clone(BinaryResources.GetInt(1) <> 0)
                                End If

                            Case BinaryResources.GetInt(0)
                                ' MyWallWidth is filled only for cap beams. Otherwise, or if the
                                ' lookup throws, it keeps the resource double 8 value, and the
                                ' connection types below that use it see that value.
                                Dim MyWallWidth As Double = BinaryResources.GetDouble(8)
                                If IsCapBeam Then
                                    Try
                                        ' Segments flagged DoNotLinkToDesignSection take their
                                        ' width from the project's Walls list. All others read it
                                        ' from the design section's wall via DSindex and
                                        ' WallIndex.
                                        If thisPRoject.WallPerimeters(WP_Index).SEGS(WS_Index).DoNotLinkToDesignSection Then
                                            Dim MyWallSectionObj As WallDesign.Wall = thisPRoject.Walls(thisPRoject.WallPerimeters(WP_Index).SEGS(WS_Index).WallSectionIndex)
                                            Dim dW As Double = MyWallSectionObj.Width / BinaryResources.GetDouble(11)
                                            MyWallWidth = MyWallSectionObj.Width
                                            ' For the wall type class equal to resource integer
                                            ' 75, the width is the first diaphragm's flange
                                            ' thickness times ProjectInfo.Span rather than the
                                            ' wall's Width.
                                            If MyWallSectionObj.WallTypeClassIndex = BinaryResources.GetInt(75) Then
                                                dW = (MyWallSectionObj.Diaphragm(BinaryResources.GetInt(1)).FlangeThickness * ProjectInfo.Span) / BinaryResources.GetDouble(11)
                                                MyWallWidth = MyWallSectionObj.Diaphragm(BinaryResources.GetInt(1)).FlangeThickness * ProjectInfo.Span
                                            End If
                                        Else
                                            Dim thisDS As Integer = thisPRoject.WallPerimeters(WP_Index).SEGS(WS_Index).DSindex
                                            Dim thisWall As Integer = thisPRoject.WallPerimeters(WP_Index).SEGS(WS_Index).WallIndex
                                            Dim dW As Double = thisPRoject.DesignSections(thisDS).Walls(thisWall).MyWall.WallWidth() / BinaryResources.GetDouble(11)
                                            MyWallWidth = thisPRoject.DesignSections(thisDS).Walls(thisWall).MyWall.WallWidth()
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If

                                ' This branch uses its own angle and node locals. TBottomPUP and
                                ' TBottomPLAC are computed but never copied back to the caller, so
                                ' only the angles come out of it.
                                Dim StartAng2, EndAng2 As Double
                                StartAng2 = BinaryResources.GetDouble(8)
                                EndAng2 = BinaryResources.GetDouble(8)
                                Dim TBottomPUP, TBottomPLAC As NodeTools.Node
                                TBottomPUP = TPointUPP.Clone(BinaryResources.GetInt(1) <> 0)
                                TBottomPLAC = TPointBPP.Clone(BinaryResources.GetInt(1) <> 0)
                                ' W2 is shared by the start and end blocks. The end block
                                ' reassigns it only on a successful design-section lookup, so a
                                ' failed lookup leaves the start block's value in place.
                                Dim W2 As Double

                                If Not (Me.StartWalerIndex >= BinaryResources.GetInt(1) AndAlso Me.ConnectionTypeToStartWaler > BinaryResources.GetInt(1)) Then GoTo SkipStructuralStart

                                Dim ThisStructuralwalerObject As Waler
                                Dim thisWalerStartEndPP As List(Of NodeTools.Node)
                                ThisStructuralwalerObject = Me.GetStartWaler(thisPRoject.Walers, BinaryResources.GetInt(0) <> 0)
                                thisWalerStartEndPP = New List(Of NodeTools.Node)
                                thisWalerStartEndPP = ThisStructuralwalerObject.GetStartEndNodes(thisPRoject.Nodes, thisPRoject.Connectors, thisPRoject.WallPerimeters, thisPRoject.Walers, BinaryResources.GetInt(0) <> 0)

                                Dim Ang_NonRotatedBeam, Ang_RotatedWaler As Double
                                Ang_NonRotatedBeam = GeometryHelpers.FindAnglefromX(TPointUPP, TPointBPP)
                                Ang_RotatedWaler = GeometryHelpers.FindAnglefromX(thisWalerStartEndPP(BinaryResources.GetInt(1)), thisWalerStartEndPP(BinaryResources.GetInt(0)))
                                ' The NoCapEffect width variants are used here, and any cap-beam
                                ' allowance is then made by hand with W2 in each case below.
                                Dim displp As Double = ThisStructuralwalerObject.Return_MyPlanWidthNoCapEffect(Dock_Nodes, thisPRoject.Connectors2, ThisStructuralwalerObject.WL_Index, thisPRoject)

                                Dim AllignedWithStartWaler As Boolean
                                Dim wdW As Double = Return_MyPlanWidthNoCapEffect(Dock_Nodes, thisPRoject.Connectors2, ThisStructuralwalerObject.WL_Index, thisPRoject)
                                If Math.Round(TPointBPP.X, BinaryResources.GetInt(2)) = Math.Round(thisWalerStartEndPP(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2)) And Math.Round(TPointBPP.Y, BinaryResources.GetInt(2)) = Math.Round(thisWalerStartEndPP(BinaryResources.GetInt(1)).Y, BinaryResources.GetInt(2)) Then
                                    AllignedWithStartWaler = (BinaryResources.GetInt(0) And &HFF) <> 0
                                End If

                                ' W2 is read from the start neighbour's segment with the same
                                ' two-source rule as MyWallWidth above. A failing lookup leaves W2
                                ' at zero.
                                Try
                                    If thisPRoject.WallPerimeters(ThisStructuralwalerObject.WP_Index).SEGS(ThisStructuralwalerObject.WS_Index).DoNotLinkToDesignSection Then
                                        Dim StructuralWalerSectionObj As WallDesign.Wall = thisPRoject.Walls(thisPRoject.WallPerimeters(ThisStructuralwalerObject.WP_Index).SEGS(ThisStructuralwalerObject.WS_Index).WallSectionIndex)
                                        W2 = StructuralWalerSectionObj.Width
                                        If StructuralWalerSectionObj.WallTypeClassIndex = BinaryResources.GetInt(75) Then
                                            W2 = StructuralWalerSectionObj.Diaphragm(BinaryResources.GetInt(1)).FlangeThickness * ProjectInfo.Span
                                        End If
                                    Else
                                        Dim thisDS As Integer = thisPRoject.WallPerimeters(ThisStructuralwalerObject.WP_Index).SEGS(ThisStructuralwalerObject.WS_Index).DSindex
                                        Dim thisWall As Integer = thisPRoject.WallPerimeters(ThisStructuralwalerObject.WP_Index).SEGS(ThisStructuralwalerObject.WS_Index).WallIndex
                                        W2 = thisPRoject.DesignSections(thisDS).Walls(thisWall).MyWall.WallWidth()
                                    End If
                                Catch ex As Exception
                                End Try


                                Select Case Me.ConnectionTypeToStartWaler
                                    Case BinaryResources.GetInt(0)
                                        Dim NewPrimeNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                                        ' For a cap-beam neighbour the offset becomes minus the
                                        ' excess of its plan width over its wall width, divided by
                                        ' resource double 11. Otherwise it is simply negated. For
                                        ' example, with displp = 1.0 and W2 = 0.6 it becomes -0.4
                                        ' divided by that value.
                                        If ThisStructuralwalerObject.IsCapBeam Then
                                            displp = -(displp - W2) / BinaryResources.GetDouble(11)
                                        Else
                                            displp = -displp
                                        End If
                                        If AllignedWithStartWaler Then
                                            Dim Alpha_Prime As Boolean = BinaryResources.GetInt(1) <> 0
                                            NewPrimeNode = GeometryHelpers.OffSetNodeObj(thisWalerStartEndPP(BinaryResources.GetInt(1)), displp, Ang_RotatedWaler - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                            If thisWalerStartEndPP(BinaryResources.GetInt(1)).X = thisWalerStartEndPP(BinaryResources.GetInt(0)).X Then
                                                Alpha_Prime = BinaryResources.GetInt(0) <> 0
                                            End If
                                            ' When the two tangents differ by less than resource
                                            ' double 16 the lines are close to parallel, so their
                                            ' intersection would be far off or undefined. The
                                            ' start point is kept where it was instead.
                                            If Math.Abs(Math.Tan(Ang_NonRotatedBeam) - Math.Tan(Ang_RotatedWaler)) < BinaryResources.GetDouble(16) Then
                                                TBottomPUP.X = TPointUPP.X
                                                TBottomPUP.Y = TPointUPP.Y
                                            Else
                                                GeometryHelpers.LinesInfiniteIntersect(NewPrimeNode.X, NewPrimeNode.Y, Math.Tan(Ang_RotatedWaler), Alpha_Prime, TPointUPP.X, TPointUPP.Y, Math.Tan(Ang_NonRotatedBeam), TBottomPUP.X, TBottomPUP.Y)
                                            End If
                                        Else
                                            Dim Alpha_PrimePrime As Boolean = BinaryResources.GetInt(1) <> 0
                                            ' The non-aligned path anchors at the neighbour's node
                                            ' at index 0 and negates the offset, putting the
                                            ' parallel line on the opposite side compared with the
                                            ' aligned path.
                                            NewPrimeNode = GeometryHelpers.OffSetNodeObj(thisWalerStartEndPP(BinaryResources.GetInt(0)), -displp, Ang_RotatedWaler - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                            If thisWalerStartEndPP(BinaryResources.GetInt(1)).X = thisWalerStartEndPP(BinaryResources.GetInt(0)).X Then
                                                Alpha_PrimePrime = BinaryResources.GetInt(0) <> 0
                                            End If
                                            If Math.Abs(Math.Tan(Ang_NonRotatedBeam) - Math.Tan(Ang_RotatedWaler)) < BinaryResources.GetDouble(16) Then
                                                TBottomPUP.X = TPointUPP.X
                                                TBottomPUP.Y = TPointUPP.Y
                                            Else
                                                GeometryHelpers.LinesInfiniteIntersect(NewPrimeNode.X, NewPrimeNode.Y, Math.Tan(Ang_RotatedWaler), Alpha_PrimePrime, TPointUPP.X, TPointUPP.Y, Math.Tan(Ang_NonRotatedBeam), TBottomPUP.X, TBottomPUP.Y)
                                            End If
                                        End If

                                    Case BinaryResources.GetInt(0) + 1
                                        ' The angle is built the same way as in the first dock
                                        ' type. The width used for the slide differs, as set just
                                        ' below.
                                        StartAng2 = BinaryResources.GetDouble(17) * (Ang_NonRotatedBeam + Ang_RotatedWaler) + BinaryResources.GetDouble(14)
                                        StartAng2 = Ang_NonRotatedBeam + BinaryResources.GetDouble(14) - StartAng2
                                        If ThisStructuralwalerObject.IsCapBeam Then
                                            ' For a cap-beam neighbour, half-like scaling of W2 by
                                            ' resource double 11 is subtracted from this beam's
                                            ' width. Otherwise the width is negated, which
                                            ' reverses the slide direction along the beam.
                                            wdW += -W2 / BinaryResources.GetDouble(11)
                                        Else
                                            wdW = -wdW
                                        End If
                                        Dim shox As Double = BinaryResources.GetDouble(17) * wdW * Math.Tan(StartAng2)

                                        TBottomPUP = GeometryHelpers.OffSetNodeObj(TPointUPP, shox, Ang_NonRotatedBeam, BinaryResources.GetDouble(8))

                                    Case BinaryResources.GetInt(0) + 2
                                        ' This type corrects the neighbour's width against this
                                        ' beam's own MyWallWidth, not against W2. It relies on the
                                        ' value set in the cap-beam block at the top of this
                                        ' branch.
                                        displp += -(displp - MyWallWidth) / BinaryResources.GetDouble(11)
                                        Dim NewPrimeNode As NodeTools.Node
                                        If AllignedWithStartWaler Then
                                            Dim Alpha_Prime As Boolean = BinaryResources.GetInt(1) <> 0
                                            NewPrimeNode = GeometryHelpers.OffSetNodeObj(thisWalerStartEndPP(BinaryResources.GetInt(1)), displp, Ang_RotatedWaler - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                            If thisWalerStartEndPP(BinaryResources.GetInt(1)).X = thisWalerStartEndPP(BinaryResources.GetInt(0)).X Then
                                                Alpha_Prime = BinaryResources.GetInt(0) <> 0
                                            End If
                                            ' Unlike the base type, this case has no near-parallel
                                            ' guard and always asks LinesInfiniteIntersect for the
                                            ' meeting point.
                                            GeometryHelpers.LinesInfiniteIntersect(NewPrimeNode.X, NewPrimeNode.Y, Math.Tan(Ang_RotatedWaler), Alpha_Prime, TPointUPP.X, TPointUPP.Y, Math.Tan(Ang_NonRotatedBeam), TBottomPUP.X, TBottomPUP.Y)
                                        Else
                                            Dim Alpha_PrimePrime As Boolean = BinaryResources.GetInt(1) <> 0
                                            NewPrimeNode = GeometryHelpers.OffSetNodeObj(thisWalerStartEndPP(BinaryResources.GetInt(0)), -displp, Ang_RotatedWaler - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                            If thisWalerStartEndPP(BinaryResources.GetInt(1)).X = thisWalerStartEndPP(BinaryResources.GetInt(0)).X Then
                                                Alpha_PrimePrime = BinaryResources.GetInt(0) <> 0
                                            End If
                                            GeometryHelpers.LinesInfiniteIntersect(NewPrimeNode.X, NewPrimeNode.Y, Math.Tan(Ang_RotatedWaler), Alpha_PrimePrime, TPointUPP.X, TPointUPP.Y, Math.Tan(Ang_NonRotatedBeam), TBottomPUP.X, TBottomPUP.Y)
                                        End If

                                End Select
SkipStructuralStart:

                                ' The end block applies the same guard as the start block, using
                                ' the end waler index and the end connection type.
                                If Not (Me.EndWalerIndex >= BinaryResources.GetInt(1) AndAlso Me.ConnectionTypeToEndWaler > BinaryResources.GetInt(1)) Then GoTo SkipStructuralEnd

                                Dim ThisEndStructuralwalerObject As Waler = Me.GetEndWaler(thisPRoject.Walers, BinaryResources.GetInt(0) <> 0)
                                Dim thisWalerEndEndPP As New List(Of NodeTools.Node)
                                thisWalerEndEndPP = ThisEndStructuralwalerObject.GetStartEndNodes(thisPRoject.Nodes, thisPRoject.Connectors, thisPRoject.WallPerimeters, thisPRoject.Walers, BinaryResources.GetInt(0) <> 0)
                                Dim Ang_ConNonRotatedBeam As Double = GeometryHelpers.FindAnglefromX(TPointUPP, TPointBPP)
                                Dim Ang_ConRotatedWaler As Double = GeometryHelpers.FindAnglefromX(thisWalerEndEndPP(BinaryResources.GetInt(1)), thisWalerEndEndPP(BinaryResources.GetInt(0)))
                                Dim EndDisplp As Double = ThisEndStructuralwalerObject.Return_MyPlanWidthNoCapEffect(Dock_Nodes, thisPRoject.Connectors2, ThisEndStructuralwalerObject.WL_Index, thisPRoject)
                                Dim EndwdW As Double = Return_MyPlanWidthNoCapEffect(Dock_Nodes, thisPRoject.Connectors2, ThisEndStructuralwalerObject.WL_Index, thisPRoject)

                                ' Only the design-section source is tried for the end neighbour.
                                ' If it throws, W2 still holds the start neighbour's width or
                                ' zero.
                                Try
                                    Dim thisDS As Integer = thisPRoject.WallPerimeters(ThisEndStructuralwalerObject.WP_Index).SEGS(ThisEndStructuralwalerObject.WS_Index).DSindex
                                    Dim thisWall As Integer = thisPRoject.WallPerimeters(ThisEndStructuralwalerObject.WP_Index).SEGS(ThisEndStructuralwalerObject.WS_Index).WallIndex
                                    W2 = thisPRoject.DesignSections(thisDS).Walls(thisWall).MyWall.WallWidth()
                                Catch ex As Exception
                                End Try

                                Dim AllignedWithEndWaler As Boolean
                                ' End alignment compares TPointBPP with the end neighbour's node
                                ' at index 1, rounding to resource-integer-2 digits as on the
                                ' start side.
                                If Math.Round(TPointBPP.X, BinaryResources.GetInt(2)) = Math.Round(thisWalerEndEndPP(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2)) And Math.Round(TPointBPP.Y, BinaryResources.GetInt(2)) = Math.Round(thisWalerEndEndPP(BinaryResources.GetInt(1)).Y, BinaryResources.GetInt(2)) Then
                                    AllignedWithEndWaler = (BinaryResources.GetInt(0) And &HFF) <> 0
                                End If

                                Select Case Me.ConnectionTypeToEndWaler
                                    Case BinaryResources.GetInt(0)
                                        Dim NewPrimeNode As NodeTools.Node
                                        If AllignedWithEndWaler Then
                                            Dim Sigma_Prime As Boolean = BinaryResources.GetInt(1) <> 0
                                            If ThisEndStructuralwalerObject.IsCapBeam Then
                                                ' The cap-beam adjustment is made only inside the
                                                ' aligned path. On the non-aligned path below,
                                                ' EndDisplp is the raw NoCapEffect width.
                                                EndDisplp = -(EndDisplp - W2) / BinaryResources.GetDouble(11)
                                            Else
                                                EndDisplp = -EndDisplp
                                            End If
                                            ' The adjusted width is negated again at the call, so
                                            ' the offset sign is the reverse of the start-side
                                            ' aligned case.
                                            NewPrimeNode = GeometryHelpers.OffSetNodeObj(thisWalerEndEndPP(BinaryResources.GetInt(1)), -EndDisplp, Ang_ConRotatedWaler - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                            If thisWalerEndEndPP(BinaryResources.GetInt(1)).X = thisWalerEndEndPP(BinaryResources.GetInt(0)).X Then
                                                Sigma_Prime = BinaryResources.GetInt(0) <> 0
                                            End If
                                            ' The near-parallel guard keeps TPointBPP as the end
                                            ' point when the beam and end neighbour tangents
                                            ' differ by less than resource double 16.
                                            If Math.Abs(Math.Tan(Ang_ConNonRotatedBeam) - Math.Tan(Ang_ConRotatedWaler)) < BinaryResources.GetDouble(16) Then
                                                TBottomPLAC.X = TPointBPP.X
                                                TBottomPLAC.Y = TPointBPP.Y
                                            Else
                                                GeometryHelpers.LinesInfiniteIntersect(NewPrimeNode.X, NewPrimeNode.Y, Math.Tan(Ang_ConRotatedWaler), Sigma_Prime, TPointUPP.X, TPointUPP.Y, Math.Tan(Ang_ConNonRotatedBeam), TBottomPLAC.X, TBottomPLAC.Y)
                                            End If
                                        Else
                                            Dim Sigma_PrimePrime As Boolean = BinaryResources.GetInt(1) <> 0
                                            NewPrimeNode = GeometryHelpers.OffSetNodeObj(thisWalerEndEndPP(BinaryResources.GetInt(0)), EndDisplp, Ang_ConRotatedWaler - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                            If thisWalerEndEndPP(BinaryResources.GetInt(1)).X = thisWalerEndEndPP(BinaryResources.GetInt(0)).X Then
                                                Sigma_PrimePrime = BinaryResources.GetInt(0) <> 0
                                            End If
                                            GeometryHelpers.LinesInfiniteIntersect(NewPrimeNode.X, NewPrimeNode.Y, Math.Tan(Ang_ConRotatedWaler), Sigma_PrimePrime, TPointUPP.X, TPointUPP.Y, Math.Tan(Ang_ConNonRotatedBeam), TBottomPLAC.X, TBottomPLAC.Y)
                                        End If

                                    Case BinaryResources.GetInt(0) + 1
                                        ' The end angle uses the same constant pair as in the
                                        ' first dock type. The slide width is adjusted below with
                                        ' W2 or negation, as on the start side.
                                        EndAng2 = (Ang_ConNonRotatedBeam + BinaryResources.GetDouble(10) + Ang_ConRotatedWaler) * BinaryResources.GetDouble(17)
                                        EndAng2 = Ang_ConNonRotatedBeam + BinaryResources.GetDouble(12) - EndAng2
                                        If ThisEndStructuralwalerObject.IsCapBeam Then
                                            EndwdW += -W2 / BinaryResources.GetDouble(11)
                                        Else
                                            EndwdW = -EndwdW
                                        End If
                                        Dim shox As Double = BinaryResources.GetDouble(17) * EndwdW * Math.Tan(EndAng2)

                                        ' The slide is applied from TPointBPP with shox as
                                        ' computed, not negated, unlike the matching case in the
                                        ' first dock type.
                                        TBottomPLAC = GeometryHelpers.OffSetNodeObj(TPointBPP, shox, Ang_ConNonRotatedBeam, BinaryResources.GetDouble(8))

                                    Case BinaryResources.GetInt(0) + 2
                                        ' EndDisplp is corrected against this beam's MyWallWidth
                                        ' before either path, so both the aligned and non-aligned
                                        ' offsets use the adjusted width.
                                        EndDisplp += -(EndDisplp - MyWallWidth) / BinaryResources.GetDouble(11)
                                        Dim NewPrimeNode As NodeTools.Node
                                        If AllignedWithEndWaler Then
                                            Dim Sigma_Prime As Boolean = BinaryResources.GetInt(1) <> 0
                                            NewPrimeNode = GeometryHelpers.OffSetNodeObj(thisWalerEndEndPP(BinaryResources.GetInt(1)), -EndDisplp, Ang_ConRotatedWaler - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                            If thisWalerEndEndPP(BinaryResources.GetInt(1)).X = thisWalerEndEndPP(BinaryResources.GetInt(0)).X Then
                                                Sigma_Prime = BinaryResources.GetInt(0) <> 0
                                            End If
                                            GeometryHelpers.LinesInfiniteIntersect(NewPrimeNode.X, NewPrimeNode.Y, Math.Tan(Ang_ConRotatedWaler), Sigma_Prime, TPointUPP.X, TPointUPP.Y, Math.Tan(Ang_ConNonRotatedBeam), TBottomPLAC.X, TBottomPLAC.Y)
                                        Else
                                            Dim Sigma_PrimePrime As Boolean = BinaryResources.GetInt(1) <> 0
                                            NewPrimeNode = GeometryHelpers.OffSetNodeObj(thisWalerEndEndPP(BinaryResources.GetInt(0)), EndDisplp, Ang_ConRotatedWaler - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                            If thisWalerEndEndPP(BinaryResources.GetInt(1)).X = thisWalerEndEndPP(BinaryResources.GetInt(0)).X Then
                                                Sigma_PrimePrime = BinaryResources.GetInt(0) <> 0
                                            End If
                                            GeometryHelpers.LinesInfiniteIntersect(NewPrimeNode.X, NewPrimeNode.Y, Math.Tan(Ang_ConRotatedWaler), Sigma_PrimePrime, TPointUPP.X, TPointUPP.Y, Math.Tan(Ang_ConNonRotatedBeam), TBottomPLAC.X, TBottomPLAC.Y)
                                        End If

                                End Select
SkipStructuralEnd:

                                ' Only the angles are passed back here. ApplyNodeChanges is not
                                ' consulted in this branch, and TPointUPP and TPointBPP stay as
                                ' passed.
                                StartAng = StartAng2
                                EndAng = EndAng2
                        End Select

                    Case 2
                        ' For section type 2, a local steel section is filled with the depth and
                        ' breadth of the bearing at this waler's WL_Index and a section label made
                        ' from resource integer 3. No output parameter is assigned on this path.
                        Dim LLx As New SteelBeamXml.SteelBeamSection
                        LLx.D = thisPRoject.Bearings(Me.WL_Index).Depth
                        LLx.bf = thisPRoject.Bearings(Me.WL_Index).Breadth

                        LLx.Section = CStr(BinaryResources.GetInt(3))


                End Select

            Catch ex As Exception

            End Try

        End Sub

    End Class
End Module
