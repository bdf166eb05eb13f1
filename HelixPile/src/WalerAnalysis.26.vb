Imports HelixPile.ObbeNia

Partial Module WalerAnalysis
    Partial Public Class Waler


        ''' <summary>
        ''' Measures Mystring once for its height and once for its width. The anchor is set back
        ''' from station CodeX by the text height and moved down from elevation ycod by the width
        ''' divided by a resource value. GraphDrawing2.RotateString then draws the text at a fixed
        ''' resource angle, so the rotated note sits beside its axis position instead of across it.
        ''' </summary>
        Sub DrawAxisNoteVertical(ByRef pl As Graphics, ByRef bx As Integer, ByRef bY As Integer, ByRef CodeX As Double, ByRef ycod As Double, ByRef GB As GraphDrawing2.GraphSettings, ByRef Mystring As String, ByRef MyBrush As Brush, ByRef MyFont As Font)
            Dim x As Integer
            Dim y As Integer
            Dim stringwidth As Integer
            Dim ribbonheight As Integer
            ribbonheight = pl.MeasureString(Mystring, MyFont).Height
            stringwidth = pl.MeasureString(Mystring, MyFont).Width
            x = bx + (CodeX - GB.Xmin) * GB.XScale - ribbonheight
            y = bY + (GB.Ymax - ycod) * GB.XScale + stringwidth / BinaryResources.GetDouble(11)
            GraphDrawing2.RotateString(pl, Mystring, BinaryResources.GetInt(706), x, y, MyFont)
        End Sub

        ''' <summary>
        ''' Draws a leader and a force arrow for each strut or anchor that meets this waler at the
        ''' given stage. PositionAllAStrutAnchorWalerExtendedArrays fills parallel arrays: station
        ''' (pointX), element kind (pointidex), element index (SourceElementIndex) and start/end
        ''' variant (VariantIndex). This method reads one force and one reaction per entry and draws
        ''' them at row ypp, with the arrow length scaled by RR.
        ''' </summary>
        Private Sub DrawHorizontalStack_SupportReactions(ByRef pl As Graphics, ByRef stage As Integer, ByRef bMultiP As Integer, ByRef Soldier As List(Of StrutHelpers.Strut), ByRef Wall As List(Of AnchorModule2.Anchor), ByRef bX As Integer, ByRef bY As Integer, ByRef GB As GraphDrawing2.GraphSettings, ByRef ypp As Double, ByRef RR As Double, ByRef pm As List(Of NodeTools.Node), ByRef MyNodeList As List(Of GeometryHelpers.NodeWithLayers), ByRef Wl As List(Of WallModel.WallPerimeter), ByRef Lp As CountryLookup.ProjectModel)
            Dim iParkSpot As Integer
            Dim iStage As Integer
            Dim bForce As Double
            Dim Xpos As Integer
            Dim Ypos As Integer
            Dim rr1 As Double
            Dim dSupportReaction As Double
            Dim bText As String
            Dim MyangDelta As Double
            Dim Mystring As String
            ' The waler's own plan angle is the reference: each support direction is drawn
            ' relative to it, offset by the same resource value that is added again to rr1.
            Dim PresentAngleInPlan = GetHorizontalAngleRAD(pm, MyNodeList, Wl, False)
            PresentAngleInPlan += BinaryResources.GetDouble(84)

            Dim pointX(0) As Double
            Dim pointidex(0) As Integer
            Dim SourceElementIndex(0) As Integer
            Dim VariantIndex(0) As Integer
            ' Kind 3 marks an entry that is not drawn. If the positioning call leaves this
            ' one-slot array untouched, the lone placeholder is skipped.
            pointidex(0) = 3

            ' Stage numbers beyond the waler's last defined stage are clamped to that last stage,
            ' so later stages reuse its state.
            iStage = Math.Min(stage, IsActive.GetUpperBound(0))

            Dim pppL As Double = ReturnLength(pm, MyNodeList, Wl, Lp.Walers, True)
            PositionAllAStrutAnchorWalerExtendedArrays(Lp, iStage, pointX, pointidex, VariantIndex, bMultiP, SourceElementIndex, pm, MyNodeList, Wl, Lp.Walers, True, pppL)

            Dim ii As Integer
            ' The upper bound itself is the condition, so the loop runs only when
            ' SourceElementIndex holds two or more entries.
            If SourceElementIndex IsNot Nothing AndAlso SourceElementIndex.GetUpperBound(0) Then
                For ii = 0 To SourceElementIndex.GetUpperBound(0)
                    Select Case pointidex(ii)
                        Case 0
                            ' Each strut clamps the stage against its own IsActive bound, because
                            ' struts may carry fewer stages than the waler.
                            iParkSpot = Math.Min(stage, Soldier(SourceElementIndex(ii)).IsActive.GetUpperBound(0))
                            bText = Soldier(SourceElementIndex(ii)).Name
                            ' Variant 0 reads the strut's start end and variant 1 its end end. The
                            ' angle and the FxST/FxEND force are taken from the same end.
                            Select Case VariantIndex(ii)
                                Case 0
                                    'start node
                                    MyangDelta = Soldier(SourceElementIndex(ii)).MyAngle(Lp.Nodes, Lp.Walers, True, Wl, Lp)
                                    bForce = Soldier(SourceElementIndex(ii)).MySupport.FxST(iParkSpot)
                                Case 1
                                    MyangDelta = Soldier(SourceElementIndex(ii)).MyAngle(Lp.Nodes, Lp.Walers, False, Wl, Lp)
                                    bForce = Soldier(SourceElementIndex(ii)).MySupport.FxEND(iParkSpot)
                            End Select
                            ' For struts the second printed value is the axial force at the
                            ' clamped stage, independent of which end was picked.
                            dSupportReaction = Soldier(SourceElementIndex(ii)).MySupport.AxialForces(iParkSpot)
                        Case 1
                            iParkSpot = Math.Min(stage, Wall(SourceElementIndex(ii)).IsActive.GetUpperBound(0))
                            bText = Wall(SourceElementIndex(ii)).Name
                            Select Case VariantIndex(ii)
                                Case 0
                                    ' For anchors only the start force is used. It is reduced by
                                    ' the absolute cosine of angleZ, scaled by the ratio of two
                                    ' resource values. The reaction printed as Fx is that same
                                    ' reduced force.
                                    bForce = Wall(SourceElementIndex(ii)).MySupport.FxST(iParkSpot) * Math.Abs(Math.Cos(Wall(SourceElementIndex(ii)).angleZ * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)))
                            End Select
                            dSupportReaction = bForce
                        Case 2

                    End Select
                    If pointidex(ii) <> 3 Then

                        ' Screen X follows the station along the waler and screen Y is the fixed
                        ' row ypp, so all arrows of one stage line up on one baseline.
                        Xpos = bX + (pointX(ii) - GB.Xmin) * GB.XScale
                        Ypos = bY + (GB.Ymax - ypp) * GB.YScale
                        ' The arrow length is proportional to the force. A negative force gives a
                        ' negative length, which is passed on unchanged to DrawLeaderTo.
                        Dim bFxPoint As Double = bForce * RR
                        Mystring = "F: " & Math.Round(bForce, Lp.GeneralInfo.ai)
                        Mystring &= " /Fx: " & Math.Round(dSupportReaction, Lp.GeneralInfo.ai)
                        Mystring &= " / A " & bText
                        ' rr1 is the support direction relative to the waler's plan angle, shifted
                        ' by the resource offset.
                        rr1 = MyangDelta - PresentAngleInPlan
                        rr1 += BinaryResources.GetDouble(84)
                        Dim angleInDegrees As String = CStr(Math.Abs(Math.Round(rr1 * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 0)))
                        Dim r1 As Double = 0
                        Dim r2 As Double = -rr1

                        ' When the cosine of -rr1 (rounded to two places) is negative, the arc is
                        ' mirrored. r1 becomes a resource value and r2 = 2*r1 - rr1, and the
                        ' printed angle is recomputed from r2 - r1. The arc is then drawn from the
                        ' reflected baseline rather than sweeping the long way round.
                        If Math.Round(Math.Cos(r2), 2) < 0 Then
                            r1 = BinaryResources.GetDouble(10)
                            r2 = r1 - (rr1 - r1)
                            angleInDegrees = CStr(Math.Abs(Math.Round((r2 - r1) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 0)))
                        End If
                        GraphDrawing2.DrawLeaderAngle(pl, Xpos, Ypos, r1, r2, 1, BinaryResources.GetDouble(85), BinaryResources.GetDouble(96), angleInDegrees, Color.Red)

                        GraphDrawing2.DrawLeaderTo(pl, Xpos, Ypos, bFxPoint, rr1, BinaryResources.GetDouble(85), 0, Mystring, Pens.Green, UnitConversions.ValueFont, BinaryResources.GetDouble(85))

                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Draws the load-assumption bands beneath the waler's load diagram. The first band uses
        ''' the waler's own design section and support index over the last span length. When loading
        ''' patterns are enabled, each pattern gets its own band one resource step further down,
        ''' spanning its two elevations.
        ''' </summary>
        Private Sub DrawHorizontalDSloadingAssume(ByRef pl As Graphics, ByRef bX As Integer, ByRef Wall As WallModel.WallPerimeter, ByRef ExposeSide As Integer, ByRef AllHoles As Integer, ByRef myDSs() As SummaryTableBuilder.DesignSection, ByRef RR As Double, ByRef GB As GraphDrawing2.GraphSettings, ByRef accurr As ProjectInfoHelper.ProjectInfo2)
            Dim DScase As Integer
            Dim Lawall As Integer
            Dim DS As Double

            ' A segment with UseCustomDS overrides the wall's default design section. The same
            ' choice is made in SetActivationsFromDesignSections, so the drawing and the
            ' activations refer to the same section.
            DScase = Wall.DS_Index
            If Wall.SEGS(WS_Index).UseCustomDS Then
                DScase = Wall.SEGS(WS_Index).DSindex
            End If
            Lawall = SP_Index
            ' The base band runs from 0 to the last entry of Results.SpanLength.
            DS = Results.SpanLength(Results.SpanLength.GetUpperBound(0))
            DrawHorizontalLoadAssume(pl, RR, bX, DScase, Lawall, myDSs, ExposeSide, AllHoles, GB, 0, DS, accurr)
            If UseLoadingPatters Then
                ' The pattern row is offset by a fixed screen distance converted to drawing units
                ' through YScale. All patterns share that one row.
                Dim RR1 As Double = RR + BinaryResources.GetDouble(359) / GB.YScale
                If LoadingPatterns.Count Then
                    Dim i As Integer
                    Dim upperDS As Double
                    Dim lower As Double
                    For i = 0 To LoadingPatterns.Count - 1
                        ' Elevation1 and Elevation2 may come in either order. They are sorted so
                        ' the band always runs from the smaller to the larger value.
                        upperDS = Math.Min(LoadingPatterns(i).Elevation1, LoadingPatterns(i).Elevation2)
                        lower = Math.Max(LoadingPatterns(i).Elevation1, LoadingPatterns(i).Elevation2)
                        DScase = LoadingPatterns(i).DSindex
                        Lawall = LoadingPatterns(i).PatternIndex
                        DrawHorizontalLoadAssume(pl, RR1, bX, DScase, Lawall, myDSs, ExposeSide, AllHoles, GB, upperDS, lower, accurr)
                    Next
                End If
            End If
        End Sub
        ' Marks on the waler's load diagram the stretch from station x1 to x2 whose load is taken
        ' from design section DScase (loading pattern PatternIndex, -1 none): a dimension line at
        ' row RR with the section's name, drawn as DrawAxisNoteVertical places its notes.
        Private Sub DrawHorizontalLoadAssume(ByRef pl As Graphics, ByRef RR As Double, ByRef stage As Integer, ByRef DScase As Integer, ByRef PatternIndex As Integer, ByRef myDSs() As SummaryTableBuilder.DesignSection, ByRef bX As Integer, ByRef bY As Integer, ByRef GB As GraphDrawing2.GraphSettings, ByVal x1 As Double, ByVal x2 As Double, ByRef accurr As ProjectInfoHelper.ProjectInfo2)
            ' Sorting x1 and x2 here keeps the ticks and the centred label correct even when
            ' callers pass the stretch reversed.
            Dim xa As Single = CSng(bX + (Math.Min(x1, x2) - GB.Xmin) * GB.XScale)
            Dim xb As Single = CSng(bX + (Math.Max(x1, x2) - GB.Xmin) * GB.XScale)
            Dim y As Single = CSng(bY + (GB.Ymax - RR) * GB.YScale)
            ' The end ticks are half a value-font line tall above and below the line, so the label
            ' placed above the upper tick clears it.
            Dim tick As Single = UnitConversions.ValueFont.Height / 2.0F
            pl.DrawLine(Pens.Blue, xa, y, xb, y)
            pl.DrawLine(Pens.Blue, xa, y - tick, xa, y + tick)
            pl.DrawLine(Pens.Blue, xb, y - tick, xb, y + tick)
            Dim label As String = myDSs(DScase).Name
            ' The pattern number is shown one-based. For example, PatternIndex 0 prints "(1)" and
            ' -1 prints nothing.
            If PatternIndex >= 0 Then label &= " (" & PatternIndex + 1 & ")"
            ' The label ends with the stretch length, rounded to the project's digit count (ai)
            ' and followed by its unit text (pan). For example, x1 = 2.5 and x2 = 7 give "4.5"
            ' plus the unit.
            label &= ": " & Math.Round(Math.Abs(x2 - x1), accurr.ai) & accurr.pan
            Dim w As Single = pl.MeasureString(label, UnitConversions.ValueFont).Width
            pl.DrawString(label, UnitConversions.ValueFont, Brushes.Blue, (xa + xb - w) / 2.0F, y - tick - UnitConversions.ValueFont.Height)
        End Sub
        ''' <summary>
        ''' Returns True as soon as one bending moment at the clamped stage rounds to a non-zero
        ''' value at three decimals. For example, 0.0004 counts as zero and 0.0006 does not. The
        ''' loop bound comes from the PI array while the values read are MI, so the two arrays are
        ''' expected to be the same length.
        ''' </summary>
        Function HasForceMomentResult(ByRef Stage As Integer) As Boolean
            HasForceMomentResult = False
            Dim bTest As Integer
            bTest = Math.Min(Stage, IsActive.GetUpperBound(0))
            Dim i As Integer
            For i = 0 To Results.RES(bTest).PI.GetUpperBound(0)
                If Math.Round(Results.RES(bTest).MI(i), 3) <> 0 Then
                    HasForceMomentResult = True
                    Exit For
                End If
            Next
        End Function
        ''' <summary>
        ''' Grows IsActive so that it covers stageCount, giving each new stage the flag of the
        ''' previous last stage. For example, bound 2 and stageCount 4 copy IsActive(2) into slots 3
        ''' and 4. A smaller stageCount leaves the array unchanged.
        ''' </summary>
        Sub RecheckStages(ByRef stageCount As Integer)
            Dim PlasiNum As Integer
            Dim i As Integer
            PlasiNum = IsActive.GetUpperBound(0)
            If stageCount > PlasiNum Then
                ReDim Preserve IsActive(stageCount)
                For i = PlasiNum + 1 To stageCount
                    IsActive(i) = IsActive(PlasiNum)
                Next
            End If

        End Sub
        ''' <summary>
        ''' ReDim clears every flag to False before the loop, so the result is inactive before Stage
        ''' and active from Stage to stageCount. For example, stageCount 3 and Stage 1 give F,T,T,T,
        ''' while a Stage above stageCount leaves all flags False.
        ''' </summary>
        Sub ResetActivations(ByRef stageCount As Integer, ByRef Stage As Integer)
            ReDim IsActive(stageCount)
            Dim i As Integer
            If Stage <= stageCount Then
                For i = Stage To stageCount
                    IsActive(i) = True
                Next
            End If
        End Sub
        ''' <summary>
        ''' Rebuilds IsActive from the supports that load this waler. All flags start False, and a
        ''' stage becomes active if the main support or any loading-pattern support is active there.
        ''' Without a segment index (WS_Index below 0), every stage from 0 is active.
        ''' </summary>
        Sub SetActivationsFromDesignSections(ByRef MyDS() As SummaryTableBuilder.DesignSection, ByRef myWallSegment As WallModel.WallPerimeter, ByRef stageCount As Integer)
            ReDim IsActive(stageCount)
            Dim maxActiveStage As Integer
            Dim LWall As Integer
            Dim dsIdex As Integer
            If WS_Index >= 0 Then
                If myWallSegment.SEGS(WS_Index).UseCustomDS Then
                    dsIdex = myWallSegment.SEGS(WS_Index).DSindex
                Else
                    dsIdex = myWallSegment.DS_Index
                End If
                LWall = SP_Index
                ' SP_Index below 0 skips the main support, leaving activation to the loading
                ' patterns alone.
                If LWall >= 0 Then SetActivationsTrueFromSupport(MyDS(dsIdex).Supports2(LWall), maxActiveStage)
                'search through design loading pattern structure
                If UseLoadingPatters AndAlso LoadingPatterns.Count Then
                    Dim i As Integer
                    For i = 0 To LoadingPatterns.Count - 1
                        SetActivationsTrueFromSupport(MyDS(LoadingPatterns(i).DSindex).Supports2(LoadingPatterns(i).PatternIndex), maxActiveStage)
                    Next
                End If
            Else
                ResetActivations(stageCount, 0)
            End If
        End Sub
        ''' <summary>
        ''' ORs a support's stage flags into IsActive over the range both arrays share, and raises
        ''' the ByRef second argument to the highest active stage found. If the support defines
        ''' fewer stages and is active at its last one, that activity is carried to every later
        ''' waler stage. For example, support flags F,T with waler bound 4 set stages 1 to 4 active.
        ''' </summary>
        Private Function SetActivationsTrueFromSupport(ByRef DSsupp As SoilReinforcement.Support, ByRef stageCount As Integer)
            Dim i As Integer
            Dim UBwall As Integer
            For i = 0 To Math.Min(DSsupp.IsActive.GetUpperBound(0), IsActive.GetUpperBound(0))
                If DSsupp.IsActive(i) Then
                    IsActive(i) = True
                    stageCount = Math.Max(stageCount, i)
                End If
            Next
            UBwall = DSsupp.IsActive.GetUpperBound(0)
            If IsActive.GetUpperBound(0) > UBwall AndAlso DSsupp.IsActive(DSsupp.IsActive.GetUpperBound(0)) Then
                For i = UBwall + 1 To IsActive.GetUpperBound(0)
                    IsActive(i) = True
                Next
            End If
        End Function
        ''' <summary>
        ''' Adds the design-section index of every loading pattern to ResultsDSArray, but only when
        ''' MyIndex matches this waler's WP_Index. Nothing is deduplicated, so two patterns on one
        ''' section add it twice.
        ''' </summary>
        Sub SetWaleSegmentDesignSectionArray(ByRef ResultsDSArray As ArrayList, ByRef MyIndex As Integer)
            If WP_Index = MyIndex Then
                If UseLoadingPatters AndAlso LoadingPatterns.Count Then
                    Dim i As Integer
                    For i = 0 To LoadingPatterns.Count - 1
                        ResultsDSArray.Add(LoadingPatterns(i).DSindex)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Replaces any existing segments with a single type-0 segment running from 0 to the 3-D
        ''' distance between the two nodes.
        ''' </summary>
        Sub SetHYDwaleSegs(ByRef HydIP1 As NodeTools.Node, ByRef HydIP2 As NodeTools.Node)
            Dim dlen As Double = GeometryHelpers.Node_Distance(HydIP1, HydIP2)
            Segments.Clear()
            Dim newInclType As New HydSegment
            newInclType.LeftLength = 0
            newInclType.RightLength = dlen
            newInclType.Type = 0
            Segments.Add(newInclType)
        End Sub
        ''' <summary>
        ''' Splits the segment at a hinge. With ApplyAbsCos set, the hinge length is measured back
        ''' from the wall's end (wallLength - Threshold); otherwise it is measured from the start.
        ''' The target segment is located with HingeHYD.Factor, and only type-0 segments are split,
        ''' only when ResolveAxes is set.
        ''' </summary>
        Public Sub HYDsegInsert(ByRef wallLength As Double, ByRef segs As List(Of HydSegment), ByRef HingeHYD As HydWaleInsertArgs, ByRef wlCS As BeamJackModule.JackBeam)
            Dim SegIndex As Integer
            Dim HingeL As Double
            If HingeHYD.ApplyAbsCos Then
                HingeL = wallLength - HingeHYD.Threshold
            Else
                HingeL = HingeHYD.Threshold
            End If
            Dim NewIn1 As HydSegment
            Dim NewIn2 As HydSegment
            SegIndex = HYDsegIndexAtLength(segs, HingeHYD.Factor)

            If HingeHYD.ResolveAxes Then
                If segs(SegIndex).Type = 0 Then
                    NewIn1 = New HydSegment
                    NewIn2 = New HydSegment
                    ' NewIn1 spans from the original left end to the hinge. NewIn2 is a copy of
                    ' the original starting at the hinge. After the insert, the entry at SegIndex
                    ' is overwritten with NewIn2's values.
                    NewIn1.LeftLength = segs(SegIndex).LeftLength
                    NewIn1.RightLength = HingeL
                    NewIn1.Type = 0
                    copyHYDwaleSeg(segs(SegIndex), NewIn2)
                    NewIn2.LeftLength = HingeL
                    segs.Insert(SegIndex, NewIn1)
                    copyHYDwaleSeg(NewIn2, segs(SegIndex))
                End If
            End If

        End Sub
        ''' <summary>
        ''' Returns the last segment whose span contains TestL, with both ends inclusive and either
        ''' end order accepted, or -1 if none does. Because later matches overwrite earlier ones, a
        ''' point on a shared boundary goes to the later segment. For example, segments 0–5 and 5–10
        ''' with TestL 5 give 1.
        ''' </summary>
        Private Function HYDsegIndexAtLength(ByRef segs As List(Of HydSegment), ByRef TestL As Double) As Integer
            HYDsegIndexAtLength = -1
            If segs.Count >= 1 Then
                For i = 0 To segs.Count - 1
                    If TestL >= Math.Min(segs(i).LeftLength, segs(i).RightLength) = True And TestL <= Math.Max(segs(i).LeftLength, segs(i).RightLength) = True Then
                        HYDsegIndexAtLength = i
                    End If
                Next
            End If
        End Function
        ''' <summary>
        ''' True when any waler has WalerSectionType 1. A Nothing or empty list, or one without such
        ''' a waler, returns the Boolean default False.
        ''' </summary>
        Function HYDwalersExist(ByRef myWalers As List(Of Waler)) As Boolean
            If myWalers IsNot Nothing Then
                Dim i As Integer
                For i = 0 To myWalers.Count - 1
                    If myWalers(i).WalerSectionType = 1 Then
                        HYDwalersExist = True
                        Exit For
                    End If
                Next
            End If
        End Function
        ''' <summary>
        ''' For every waler, pin offsets and the plan length between them are recomputed and the
        ''' existing jacks are refitted. If refitting reports failure (no jacks, or a jack length
        ''' outside its limits), the whole layout is regenerated with AutoGenerateHYDwale and
        ''' refitted again. Segments are always rebuilt last, so they reflect the final component
        ''' lengths.
        ''' </summary>
        Sub ReadjustHYDwalersAtNodeIndex(ByRef myWalers As List(Of Waler), ByRef nodeindex As Integer, ByRef Lp As CountryLookup.ProjectModel)
            For Each bwaler As Waler In myWalers
                Dim WaleL As Double
                bwaler.adjustPinOffsets(Lp)
                WaleL = GeometryHelpers.Node_DistancePlan(Lp.Nodes(bwaler.StartNodeId()), Lp.Nodes(bwaler.EndNodeId())) - bwaler.LpinOffsetStart - bwaler.LpinOffsetEnd
                Dim bFlag As Boolean = bwaler.adjustHydraulics(WaleL, bwaler.HYDcomponents, Lp.Connectors2(bwaler.WL_Index))
                If bFlag = False Then
                    bwaler.AutoGenerateHYDwale(Lp)
                    bwaler.adjustPinOffsets(Lp)
                    bFlag = bwaler.adjustHydraulics(WaleL, bwaler.HYDcomponents, Lp.Connectors2(bwaler.WL_Index))
                End If
                bwaler.Segments = bwaler.generateHydWaleSegList(Lp)
            Next
        End Sub
        ''' <summary>
        ''' Collects the stations of free start and end joints on beam (type 0) segments only. The
        ''' list is deduplicated when it holds more than one entry, since the end of one segment
        ''' often equals the start of the next.
        ''' </summary>
        Function HYDpinJointLocations() As List(Of Double)
            HYDpinJointLocations = New List(Of Double)
            If Segments.Count >= 1 Then
                Dim i As Integer
                For i = 0 To Segments.Count - 1
                    If Segments(i).Type = 0 Then
                        If Segments(i).JointStart_Free Then
                            HYDpinJointLocations.Add(Segments(i).LeftLength)
                        End If
                        If Segments(i).JointEnd_Free Then
                            HYDpinJointLocations.Add(Segments(i).RightLength)
                        End If
                    End If
                Next
            End If
            If HYDpinJointLocations.Count > 1 Then GeometryHelpers.ListRemoveDuplicates(HYDpinJointLocations)
        End Function
        ''' <summary>
        ''' Builds station positions for free joints, starting from the plan distance between the
        ''' wale's start node and the first segment's start node. Only components with a free joint
        ''' add their length to the running station. A station is kept only if it matches neither
        ''' globalJl nor an already collected value after rounding both sides to the same resource
        ''' digit count. A single component yields an empty list.
        ''' </summary>
        Function HYDpinJointLocationsnl(ByVal globalJl As List(Of Double), ByRef nodes As List(Of NodeTools.Node), ByRef lines As List(Of GeometryHelpers.NodeWithLayers), ByRef WLVector As List(Of WallModel.WallPerimeter), ByRef Mywalers As List(Of Waler), ByVal alignment As Boolean) As List(Of Double)
            HYDpinJointLocationsnl = New List(Of Double)
            If HYDcomponents.Count > 1 Then
                Dim TransL As Double = GeometryHelpers.Node_DistancePlan(GetStartEndNodes(nodes, lines, WLVector, Mywalers, alignment)(0), Segments(0).NodeStart)
                For i = 0 To HYDcomponents.Count - 1
                    If HYDcomponents(i).JointEnd_Free = True Or HYDcomponents(i).JointStart_Free = True Then
                        TransL += HYDcomponents(i).Length
                        Dim oData As Boolean = False
                        For j = 0 To globalJl.Count - 1
                            If Math.Round(globalJl(j), BinaryResources.GetInt(18)) = Math.Round(TransL, BinaryResources.GetInt(18)) Then
                                oData = True
                            End If
                        Next
                        For j = 0 To HYDpinJointLocationsnl.Count - 1
                            If Math.Round(HYDpinJointLocationsnl.Item(j), BinaryResources.GetInt(18)) = Math.Round(TransL, BinaryResources.GetInt(18)) Then
                                oData = True
                            End If
                        Next
                        If Not oData Then
                            HYDpinJointLocationsnl.Add(TransL)
                        End If
                    End If
                Next
            End If


        End Function
        ''' <summary>
        ''' Recomputes the pin offsets before the segment length is taken, then builds a fresh
        ''' component list for that length from connector WL_Index. The offsets are recomputed again
        ''' after the new components are set, and Segments is rebuilt from the final state.
        ''' </summary>
        Sub AutoGenerateHYDwale(ByRef Lp As CountryLookup.ProjectModel)
            Dim WaleSegmentL As Double
            adjustPinOffsets(Lp)
            WaleSegmentL = HYDwaleSegmentLength(Lp)
            HYDcomponents = autoCompleteHydWale(WaleSegmentL, Lp.Connectors2(WL_Index))
            adjustPinOffsets(Lp)
            Segments = generateHydWaleSegList(Lp)
        End Sub
        ''' <summary>
        ''' Only walers whose section type is below 0 or above 1 are regenerated. Types 0 and 1 keep
        ''' their current component layout.
        ''' </summary>
        Sub AutoGenerateHYDwale(ByRef Mywalers As List(Of Waler), ByRef Lp As CountryLookup.ProjectModel)
            If Mywalers IsNot Nothing Then
                For i = 0 To Mywalers.Count - 1
                    'generate automaticly only for hyd components
                    If Mywalers(i).WalerSectionType < 0 Or Mywalers(i).WalerSectionType > 1 Then
                        Mywalers(i).AutoGenerateHYDwale(Lp)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Fills a wale length with standard beams, longest first, and closes it with one jack
        ''' inserted at the front. Jack limits widen by SecondaryLength when a secondary piece is
        ''' used. A beam is taken while the remainder after it would stay above the minimum;
        ''' otherwise the next shorter standard length is tried. For example, Min 1, Max 3,
        ''' standards 6 and 4, and length 12 give beams 6 and 4 and then a jack of 2, in the order
        ''' jack, 6, 4. A length at or below Min returns an empty list.
        ''' </summary>
        Function autoCompleteHydWale(ByVal WallSegLength As Double, ByRef myHyd As BeamJackModule.JackBeam) As List(Of HydComponent)
            autoCompleteHydWale = New List(Of HydComponent)
            Dim MinIinclination As Double = myHyd.HYD_Lmin
            Dim MaxIinclination As Double = myHyd.HYD_Lmax
            If myHyd.IsSecondaryUsed Then
                MinIinclination += myHyd.SecondaryLength
                MaxIinclination += myHyd.SecondaryLength
            End If
            Dim HydIsUndef As Boolean = False
            Dim LeftLength As Double
            Dim HydprofL As List(Of Double)
            HydprofL = New List(Of Double)
            HydprofL.AddRange(myHyd.STDL)
            ' Sorting ascending and then reversing gives longest-first, so the fewest beams are
            ' used before a shorter size is tried.
            HydprofL.Sort()
            HydprofL.Reverse()
            LeftLength = WallSegLength
            Dim HydIndex As Integer = 0
            Dim stdLength As Double = HydprofL(HydIndex)
            Dim SeriesCompleted As Boolean = False
            autoCompleteHydWale.Clear()
            Do Until LeftLength <= MinIinclination
                If LeftLength = stdLength And HydIsUndef = True Then
                    Dim NewItem = New HydComponent
                    NewItem.Type = 0
                    NewItem.Length = stdLength
                    autoCompleteHydWale.Add(NewItem)
                    LeftLength -= stdLength
                    Exit Do
                End If
                ' Once every standard length has been tried (SeriesCompleted), the jack is added
                ' regardless of the remainder, with its length capped at the maximum.
                If LeftLength > MinIinclination And LeftLength < MaxIinclination Or SeriesCompleted Then
                    'resolve so that LeftLength is in range (Min, Max)
                    Dim NewItem = New HydComponent
                    NewItem.Type = 1
                    NewItem.LengthOut = myHyd.RamLength
                    NewItem.Length = Math.Min(LeftLength, MaxIinclination)
                    NewItem.useTransition = myHyd.IsSecondaryUsed
                    NewItem.LengthTrans = myHyd.SecondaryLength
                    autoCompleteHydWale.Insert(0, NewItem)
                    LeftLength = 0
                    Exit Do
                Else
                    If LeftLength - stdLength > MinIinclination Then
                        'if after the substraction of the standard length from the total waleLength
                        Dim NewItem = New HydComponent
                        NewItem.Type = 0
                        NewItem.Length = stdLength
                        autoCompleteHydWale.Add(NewItem)
                        LeftLength -= stdLength
                    Else
                        If HydIndex < HydprofL.Count - 1 Then
                            HydIndex += 1
                            stdLength = HydprofL(HydIndex)
                        Else
                            SeriesCompleted = True
                        End If
                    End If
                End If
            Loop


        End Function
        ''' <summary>
        ''' Counts the jack (type 1) components. The count is accumulated in a Double and converted
        ''' to Integer on return.
        ''' </summary>
        Function getHydraulicsCount(ByRef laststage As List(Of HydComponent)) As Integer
            Dim hcount As Double
            For Each hco As HydComponent In laststage
                If hco.Type = 1 Then
                    hcount += 1
                End If
            Next
            getHydraulicsCount = hcount
        End Function
        ''' <summary>
        ''' Subtracts the component lengths from WL. With asRange set, each jack contributes its
        ''' rangeMin instead of its current length. For example, WL 12 with beams 6 and 4 and one
        ''' jack with rangeMin 0.5 leaves 1.5.
        ''' </summary>
        Function getRemainingLength(ByVal WL As Double, ByRef laststage As List(Of HydComponent), ByVal asRange As Boolean) As Double
            getRemainingLength = 0
            For Each hco As HydComponent In laststage
                If hco.Type = 1 And asRange Then
                    getRemainingLength += hco.rangeMin
                Else
                    getRemainingLength += hco.Length
                End If
            Next
            getRemainingLength = WL - getRemainingLength
        End Function
        ''' <summary>
        ''' Shares the length left over by the beams and the jacks' rangeMin equally among the
        ''' jacks, then clamps each jack into the min–max range, widened by SecondaryLength when
        ''' used. Returns False when there are no jacks or the equal share falls outside the range,
        ''' but the clamped lengths are still written. For example, a share of 2 with range 1–3 sets
        ''' every jack to 2 and returns True.
        ''' </summary>
        Function adjustHydraulics(ByVal WaleL As Double, ByRef laststage As List(Of HydComponent), ByRef HydSpecs As BeamJackModule.JackBeam) As Boolean
            Dim HCcount As Integer = getHydraulicsCount(laststage)
            If HCcount = 0 Then
                adjustHydraulics = False
            Else
                adjustHydraulics = True
                Dim MinIinclination As Double = HydSpecs.HYD_Lmin
                Dim MaxIinclination As Double = HydSpecs.HYD_Lmax
                If HydSpecs.IsSecondaryUsed Then
                    MinIinclination += HydSpecs.SecondaryLength
                    MaxIinclination += HydSpecs.SecondaryLength
                End If
                Dim idealHydL As Double = getRemainingLength(WaleL, laststage, True) / HCcount
                For Each hco As HydComponent In laststage
                    If hco.Type = 1 Then
                        Select Case idealHydL
                            Case Is < MinIinclination
                                adjustHydraulics = False
                                hco.Length = MinIinclination
                            Case Else
                                hco.Length = Math.Min(idealHydL, MaxIinclination)
                                If idealHydL > MaxIinclination Then
                                    hco.Length = MaxIinclination
                                    adjustHydraulics = False
                                End If
                        End Select
                    End If
                Next
            End If
        End Function
        ''' <summary>
        ''' Uses the waler's own start and end nodes from the project model.
        ''' </summary>
        Function generateHydWaleSegList(ByRef Lp As CountryLookup.ProjectModel) As List(Of HydSegment)
            generateHydWaleSegList = generateHydWaleSegList(Lp.Nodes(StartNodeId()), Lp.Nodes(EndNodeId()))
        End Function
        ''' <summary>
        ''' Lays the components end to end from the start pin offset (ignored when not positive) and
        ''' emits typed segments. Type 0 is a beam; a jack becomes a filler (3), ram (1) and
        ''' optional transition (2), in reverse order when isReverse is set. Each segment's stations
        ''' are then placed as X/Y points on the line between the nodes, as fractions of the 3-D
        ''' node distance.
        ''' </summary>
        Function generateHydWaleSegList(ByRef pp1 As NodeTools.Node, ByRef PP2 As NodeTools.Node) As List(Of HydSegment)
            generateHydWaleSegList = New List(Of HydSegment)
            Dim posL As Double = LpinOffsetStart
            Dim p1 As New sVertexType(pp1.X, pp1.Y, pp1.Z)
            Dim p2 As New sVertexType(PP2.X, PP2.Y, PP2.Z)
            Dim dist As Double = p1.distanceToVertex(p2)
            Dim sline As New slineType(p1, p2, "2DD", "  ")
            Dim totalwaleL As Double = 0
            If posL > 0 Then totalwaleL += posL
            Dim NewItem As HydSegment
            For Each hyd As HydComponent In HYDcomponents
                Select Case hyd.Type
                    Case 0
                        NewItem = New HydSegment
                        NewItem.Type = 0
                        NewItem.LeftLength = totalwaleL
                        totalwaleL += hyd.Length
                        NewItem.RightLength = totalwaleL
                        NewItem.JointEnd_Free = hyd.JointEnd_Free
                        NewItem.JointStart_Free = hyd.JointStart_Free
                        generateHydWaleSegList.Add(NewItem)
                    Case 1
                        'Hydraulic definition
                        If hyd.isReverse Then
                            Dim hydLength As Double
                            Dim fillerL As Double
                            hydLength = hyd.Length
                            If hyd.useTransition Then
                                Dim transitionBeam As New HydSegment
                                transitionBeam.Type = 2
                                transitionBeam.LeftLength = totalwaleL
                                totalwaleL += hyd.LengthTrans
                                transitionBeam.RightLength = totalwaleL
                                generateHydWaleSegList.Add(transitionBeam)
                                hydLength -= hyd.LengthTrans
                            End If
                            Dim hydSeg As New HydSegment
                            hydSeg.Type = 1
                            hydSeg.LeftLength = totalwaleL
                            totalwaleL += hyd.LengthOut
                            hydSeg.RightLength = totalwaleL
                            generateHydWaleSegList.Add(hydSeg)
                            ' The filler takes whatever the jack length leaves after the
                            ' transition and the ram. For example, Length 3, LengthTrans 0.5 and
                            ' LengthOut 1 give a filler of 1.5, laid at stations 10–11.5,
                            ' 11.5–12.5 and 12.5–13 when starting at 10 and not reversed.
                            fillerL = hydLength - hyd.LengthOut
                            Dim fillerbeam As New HydSegment
                            fillerbeam.Type = 3
                            fillerbeam.LeftLength = totalwaleL
                            totalwaleL += fillerL
                            fillerbeam.RightLength = totalwaleL
                            generateHydWaleSegList.Add(fillerbeam)
                        Else
                            Dim hydLength As Double
                            hydLength = hyd.Length
                            If hyd.useTransition Then
                                hydLength -= hyd.LengthTrans
                            End If
                            Dim fillerL As Double
                            fillerL = hydLength - hyd.LengthOut
                            Dim fillerbeam As New HydSegment
                            fillerbeam.Type = 3
                            fillerbeam.LeftLength = totalwaleL
                            totalwaleL += fillerL
                            fillerbeam.RightLength = totalwaleL
                            generateHydWaleSegList.Add(fillerbeam)
                            Dim hydSeg As New HydSegment
                            hydSeg.Type = 1
                            hydSeg.LeftLength = totalwaleL
                            totalwaleL += hyd.LengthOut
                            hydSeg.RightLength = totalwaleL
                            generateHydWaleSegList.Add(hydSeg)
                            If hyd.useTransition Then
                                Dim transitionBeam As New HydSegment
                                transitionBeam.Type = 2
                                transitionBeam.LeftLength = totalwaleL
                                totalwaleL += hyd.LengthTrans
                                transitionBeam.RightLength = totalwaleL
                                generateHydWaleSegList.Add(transitionBeam)
                            End If
                        End If
                    ' Components of this type only advance the running station and produce no
                    ' segment, leaving a gap in the list.
                    Case BinaryResources.GetInt(33)
                        totalwaleL += hyd.Length
                End Select
            Next
            Dim PStart As sVertexType
            Dim PEnd As sVertexType
            Dim Nwt1 As NodeTools.Node
            Dim Nwt2 As NodeTools.Node
            Dim generateHydWaleSegListTransformed = New List(Of HydSegment)
            For Each g1 As HydSegment In generateHydWaleSegList
                PStart = sline.getPointAtDistanceFraction(g1.LeftLength / dist)
                PEnd = sline.getPointAtDistanceFraction(g1.RightLength / dist)
                ' Only X and Y of the interpolated points are copied into the new nodes; Z is not
                ' set.
                Nwt1 = New NodeTools.Node(False)
                Nwt1.X = PStart.X
                Nwt1.Y = PStart.Y
                Nwt2 = New NodeTools.Node(False)
                Nwt2.X = PEnd.X
                Nwt2.Y = PEnd.Y
                Dim newsegment As New HydSegment
                newsegment.Type = g1.Type
                newsegment.LeftLength = g1.LeftLength
                newsegment.RightLength = g1.RightLength
                newsegment.NodeStart = Nwt1.Clone(False)
                newsegment.NodeEnd = Nwt2.Clone(False)
                newsegment.JointEnd_Free = g1.JointEnd_Free
                newsegment.JointStart_Free = g1.JointStart_Free
                generateHydWaleSegListTransformed.Add(newsegment)
            Next
            Return generateHydWaleSegListTransformed
        End Function
        ''' <summary>
        ''' Returns the type of the first segment whose span contains posL, with both ends inclusive
        ''' and LeftLength assumed not greater than RightLength, or -1 if none does. Unlike
        ''' HYDsegIndexAtLength, a shared boundary resolves to the earlier segment.
        ''' </summary>
        Function getSegmentTypeAt(ByVal posL As Double, ByRef referSeglist As List(Of HydSegment)) As Integer
            getSegmentTypeAt = -1
            For Each hco As HydSegment In referSeglist
                If posL >= hco.LeftLength = True And posL <= hco.RightLength = True Then
                    getSegmentTypeAt = hco.Type
                    Exit Function
                End If
            Next
        End Function
        ''' <summary>
        ''' Returns the depth of the section that builds each segment type on connector WL_Index,
        ''' multiplied by AcCurr.Span. Beam maps to PrimaryBeam, ram to JackBeamB, transition to
        ''' JackBeamA and filler to SecondaryBeam. Any other type gives 0.
        ''' </summary>
        Function getWidthByType(ByVal segType As Integer, ByRef sectationTypeIndex As List(Of BeamJackModule.JackBeam), ByRef AcCurr As ProjectInfoHelper.ProjectInfo2) As Double
            getWidthByType = 0
            Select Case segType
                Case 0
                    getWidthByType = sectationTypeIndex(WL_Index).PrimaryBeam.D * AcCurr.Span
                Case 1
                    getWidthByType = sectationTypeIndex(WL_Index).JackBeamB.D * AcCurr.Span
                Case 2
                    getWidthByType = sectationTypeIndex(WL_Index).JackBeamA.D * AcCurr.Span
                Case 3
                    getWidthByType = sectationTypeIndex(WL_Index).SecondaryBeam.D * AcCurr.Span
            End Select
        End Function
        ''' <summary>
        ''' Refreshes both pin offsets. The start offset is where generateHydWaleSegList begins
        ''' laying components, and both offsets are subtracted from the node distance to get the
        ''' usable wale length.
        ''' </summary>
        Sub adjustPinOffsets(ByRef Lp As CountryLookup.ProjectModel)
            LpinOffsetStart = getPinOffset(False, Lp)
            LpinOffsetEnd = getPinOffset(True, Lp)
        End Sub
    End Class
End Module
