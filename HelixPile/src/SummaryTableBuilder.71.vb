Imports System.Xml

Partial Module SummaryTableBuilder


    Partial Public Class LoadCalculator

        ''' <summary>
        ''' Base loads as entered. Each StagedLoad keeps per-stage arrays (Qxs, Qxf, Qys, Qyf, Qzs,
        ''' Qzf, Li, Lf, IsActive) indexed by stage number, and CopyStage and EditStages change all
        ''' of them together so they stay the same length.
        ''' </summary>
        Public Segments As List(Of Loads.StagedLoad)
        ''' <summary>
        ''' Factored loads, one entry per entry of Segments and in the same order. ReadFromXML
        ''' builds this list from Segments, calculateLoadFactors writes into it, and Draw reads only
        ''' this list. Index i here must therefore always describe the same load as Segments(i).
        ''' </summary>
        Public StageSegments As List(Of Loads.StagedLoad)
        Public IsEnabled As Boolean

        Public Sub CalculateAllLoadsAllStages(ByRef section As DesignSection, ByRef anchorIndex As Integer)
            ' Factors the loads of every stage with that stage's user code (its first case); with
            ' Resume Next a stage that throws keeps what it had reached and the rest still run.
            On Error Resume Next
            ' The user code index is read once and reused for every stage. Return_TempUserCode
            ' fills TempCode by reference with the code set for stage i.
            Dim nCase As Integer = section.Return_UserCodeIndex()
            Dim TempCode As SoilCodeDefaults.SoilCodeSet = Nothing
            For i As Integer = 0 To section.GetNumberOfStages()
                section.Return_TempUserCode(i, nCase, TempCode)
                ' Only the first case of each stage's code set is used for factoring. The anchor
                ' index is passed through unchanged, so every stage factors against the same
                ' anchor.
                calculateLoadFactors(i, TempCode.Cases(0), section, anchorIndex)
            Next
        End Sub

        ''' <summary>
        ''' Converts both the base and the factored segments in place. Because Resume Next is in
        ''' effect, an error raised by one segment does not stop the others from being converted, so
        ''' a failure can leave the two lists partly converted.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            On Error Resume Next
            For i As Integer = 0 To Me.Segments.Count - 1
                Me.Segments(i).ModifyUnits(U, DoRound)
            Next
            For i As Integer = 0 To Me.StageSegments.Count - 1
                Me.StageSegments(i).ModifyUnits(U, DoRound)
            Next
        End Sub
        ''' <summary>
        ''' First finds which sign convention governs the stage. It starts from the anchor's own
        ''' primary and secondary loads and adds every segment's CalculateStageLoad result, once
        ''' with flag 1 and once with flag -1. It then rescales each segment's start and end
        ''' intensities with the multiplier for the governing flag and stores them in StageSegments.
        ''' Horizontal and vertical are decided independently.
        ''' </summary>
        Public Sub calculateLoadFactors(ByVal stage As Integer, ByRef codeCase As SoilCodeDefaults.SoilCodeCase,
                                        ByRef section As DesignSection, ByRef anchorIndex As Integer)

            'Αυτό για να μελετήσει το θέμα της ασυμμετρίας στα σημεία εφαρμογής
            Dim horPos, horNeg As Single
            Dim verPos, verNeg As Single

            ' The primary loads seed the flag-1 totals and the secondary loads seed the flag -1
            ' totals. Both come from the anchor chosen by anchorIndex for this stage.
            horPos = section.Anchors3(anchorIndex).MyLoads.HorizontalXPrimary(stage)
            horNeg = section.Anchors3(anchorIndex).MyLoads.HorizontalXSecondary(stage)

            verPos = section.Anchors3(anchorIndex).MyLoads.AxialPrimary(stage)
            verNeg = section.Anchors3(anchorIndex).MyLoads.AxialSecondary(stage)

            ' Every segment is added here whether or not IsActive is set for the stage, because
            ' this loop does not check it.
            For i = 0 To Me.Segments.Count - 1


                horPos = horPos + Me.Segments(i).CalculateStageLoad(Me.Segments(i).ForceHor(stage), codeCase, 1)
                horNeg = horNeg + Me.Segments(i).CalculateStageLoad(Me.Segments(i).ForceHor(stage), codeCase, -1)
                verPos = verPos + Me.Segments(i).CalculateStageLoad(Me.Segments(i).ForceVer(stage), codeCase, 1)
                verNeg = verNeg + Me.Segments(i).CalculateStageLoad(Me.Segments(i).ForceVer(stage), codeCase, -1)
            Next

            ' Flag 1 is used when the negative total is strictly smaller. For example, horPos = 12
            ' and horNeg = 8 picks flag 1, while a tie such as 10 and 10 falls to the flag -1
            ' branch.
            For i = 0 To Me.Segments.Count - 1


                If horNeg < horPos Then
                    ' The multiplier is CalculateStageLoad on the absolute force, so the sign of
                    ' ForceHor itself never picks the branch; only the governing totals do. That
                    ' multiplier scales the base intensity Segments(i).Qxs or Qxf, and the result
                    ' is stored for this stage only.
                    Me.StageSegments(i).Qxs(stage) = Me.Segments(i).CalculateStageLoad(Math.Abs(Me.Segments(i).ForceHor(stage)), codeCase, 1) * Me.Segments(i).Qxs(stage)
                    Me.StageSegments(i).Qxf(stage) = Me.Segments(i).CalculateStageLoad(Math.Abs(Me.Segments(i).ForceHor(stage)), codeCase, 1) * Me.Segments(i).Qxf(stage)
                Else
                    Me.StageSegments(i).Qxs(stage) = Me.Segments(i).CalculateStageLoad(Math.Abs(Me.Segments(i).ForceHor(stage)), codeCase, -1) * Me.Segments(i).Qxs(stage)
                    Me.StageSegments(i).Qxf(stage) = Me.Segments(i).CalculateStageLoad(Math.Abs(Me.Segments(i).ForceHor(stage)), codeCase, -1) * Me.Segments(i).Qxf(stage)
                End If


                ' This vertical choice does not depend on the horizontal one, so a segment can
                ' take flag 1 horizontally and flag -1 vertically in the same stage.
                If verNeg < verPos Then
                    Me.StageSegments(i).Qzs(stage) = Me.Segments(i).CalculateStageLoad(Math.Abs(Me.Segments(i).ForceVer(stage)), codeCase, 1) * Me.Segments(i).Qzs(stage)
                    Me.StageSegments(i).Qzf(stage) = Me.Segments(i).CalculateStageLoad(Math.Abs(Me.Segments(i).ForceVer(stage)), codeCase, 1) * Me.Segments(i).Qzf(stage)
                Else
                    Me.StageSegments(i).Qzs(stage) = Me.Segments(i).CalculateStageLoad(Math.Abs(Me.Segments(i).ForceVer(stage)), codeCase, -1) * Me.Segments(i).Qzs(stage)
                    Me.StageSegments(i).Qzf(stage) = Me.Segments(i).CalculateStageLoad(Math.Abs(Me.Segments(i).ForceVer(stage)), codeCase, -1) * Me.Segments(i).Qzf(stage)
                End If

            Next


        End Sub

        ''' <summary>
        ''' Sums the vertical load of every segment that is active at the stage, each passed through
        ''' CalculateStageLoad. The reversed argument only switches the sign flag from 1 to -1. The
        ''' result is 0 when Segments is Nothing or empty.
        ''' </summary>
        Public Function ReturnTrapezoidalLoadAxial(ByRef stage As Integer, ByVal reversed As Boolean, ByRef codeCase As SoilCodeDefaults.SoilCodeCase) As Double

            Dim total, load As Double


            total = 0


            If Me.Segments Is Nothing Then
                ReturnTrapezoidalLoadAxial = 0


            ElseIf Me.Segments.Count = 0 Then
                ReturnTrapezoidalLoadAxial = 0

            Else

                Dim i, stageIndex As Integer

                ' The two branches are identical except for the sign flag passed to
                ' CalculateStageLoad.
                If reversed = False Then


                    For i = 0 To Me.Segments.Count - 1

                        ' Clamps the stage to the last stage this segment stores, so a stage past
                        ' the end reuses the final stage. For example, with an IsActive upper
                        ' bound of 2 and stage 5, stageIndex becomes 2, and ForceVer is read at
                        ' that same clamped index.
                        stageIndex = Math.Min(stage, Me.Segments(i).IsActive.GetUpperBound(0))


                        If Me.Segments(i).IsActive(stageIndex) = True Then

                            load = Me.Segments(i).CalculateStageLoad(Me.Segments(i).ForceVer(stageIndex), codeCase, 1)

                            total = total + load

                        End If

                    Next

                Else


                    For i = 0 To Me.Segments.Count - 1

                        stageIndex = Math.Min(stage, Me.Segments(i).IsActive.GetUpperBound(0))


                        If Me.Segments(i).IsActive(stageIndex) = True Then

                            load = Me.Segments(i).CalculateStageLoad(Me.Segments(i).ForceVer(stageIndex), codeCase, -1)

                            total = total + load

                        End If

                    Next


                End If


                ReturnTrapezoidalLoadAxial = total

            End If


        End Function


        ''' <summary>
        ''' Draws each factored segment as a filled trapezoid set off to one side of the pile axis
        ''' and rotated with the pile. Every load is sized against the largest absolute component in
        ''' StageSegments, and each end is labelled with its resultant magnitude.
        ''' </summary>
        Public Sub Draw(ByRef gr As System.Drawing.Graphics, ByVal stage As Integer, ByVal originX As Integer, ByVal originY As Integer, ByRef settings As GraphDrawing2.GraphSettings,
                        ByVal info As ProjectInfoHelper.ProjectInfo2, ByVal factor As Double, ByRef useAlpha As Boolean, ByRef alpha As Integer, ByRef labelFont As System.Drawing.Font,
                        ByRef pile As MOD_Helical.Helical_Pile, ByRef withSoilLoads As Boolean, ByRef otherOption As Boolean)

            Dim idx As Integer

            Dim p As New System.Drawing.Pen(System.Drawing.Color.DimGray)
            Dim q As New System.Drawing.SolidBrush(System.Drawing.Color.Orange)

            Dim scaleX As Double
            Dim scaleY As Double
            Dim dirX As Integer
            Dim dirY As Integer
            Dim refX As Double
            Dim refY As Double
            Dim angle As Single

            scaleX = settings.XScale
            scaleY = settings.YScale


            ' The drawing angle is in degrees and is derived from the pile angle. Each rotation
            ' below converts it to radians.
            angle = 180 - 18 - pile.Angle


            ' These pairs map model coordinates to screen coordinates. When an axis is reversed,
            ' positions are measured from its max edge with the sign flipped, both here and in
            ' DrawLayers.
            If settings.ReverseXAxis = False Then
                dirX = 1
                refX = settings.Xmin
            Else
                dirX = -1
                refX = settings.Xmax
            End If

            If settings.DrawCurve = False Then
                dirY = 1
                refY = settings.Ymin
            Else
                dirY = -1
                refY = settings.Ymax
            End If


            p.Width = 40.0F

            ' The diameter starts at 40 and can only grow. For a helical pile it becomes the
            ' largest of the helical Dp, the grout diameter, the external pipe Dp and the RC
            ' height. Otherwise it becomes the largest outside diameter over pile.Li. It sets how
            ' far from the axis the loads are drawn.
            Dim diameter As Single = 40.0F
            Dim maxLoad As Single

            If pile.IsHelical() Then
                diameter = Math.Max(diameter, CountryLookup.HelicalAnchors(pile.Index).Dp)

                If pile.ShaftIsGrouted Then
                    diameter = Math.Max(diameter, pile.ShaftGroutDiameter)
                End If

                If CountryLookup.HelicalAnchors(pile.Index).HasExternalPipe = True Then
                    diameter = Math.Max(diameter, CountryLookup.HelicalAnchors(pile.Index).ExternalPipe.Dp)
                End If

                If CountryLookup.HelicalAnchors(pile.Index).HasExternalRC = True Then
                    diameter = Math.Max(diameter, CountryLookup.HelicalAnchors(pile.Index).RC.Height)
                End If

            Else

                With pile


                    ' The loop is one-based but reads Li(idx - 1), so entries 0 through Count - 1
                    ' are all checked.
                    For idx = 1 To .Li.Count

                        If CountryLookup.NonHelicalSections(pile.Li(idx - 1).NonHelicalIndex).outsideDiameter > diameter Then
                            diameter = CountryLookup.NonHelicalSections(pile.Li(idx - 1).NonHelicalIndex).outsideDiameter
                        End If

                    Next

                End With

            End If



            Dim stageIndex As Integer

            ' The scale pass covers inactive segments as well, so the size of a drawn load can
            ' depend on loads that are not drawn.
            For idx = 0 To StageSegments.Count - 1

                ' A segment flagged IsSameAllStages always reads stage 0, whatever stage is being
                ' drawn.
                If StageSegments(idx).IsSameAllStages = True Then
                    stageIndex = 0
                Else
                    stageIndex = stage
                End If


                maxLoad = Math.Max(maxLoad, Math.Max(Math.Max(Math.Max(Math.Abs(StageSegments(idx).Qxf(stageIndex)), Math.Abs(StageSegments(idx).Qxs(stageIndex))),
                                           Math.Abs(StageSegments(idx).Qzf(stageIndex))), Math.Abs(StageSegments(idx).Qzs(stageIndex))))

            Next
            ' This keeps the divisions below defined. When every load is zero, each offset becomes
            ' zero and the trapezoid collapses onto its base line.
            If maxLoad = 0 Then maxLoad = 1


            'ΣΧΕΔΙΑΖΕΙ ΚΑΙ ΤΑ ΦΟΡΤΙΑ, ΚΑΙ ΤΑ ΒΑΛΑΕΙ ΝΟΥΜΕΡΑΚΙΑ
            For idx = 0 To StageSegments.Count - 1

                If StageSegments(idx).IsSameAllStages = True Then
                    stageIndex = 0
                Else
                    stageIndex = stage
                End If

                ' A segment flagged IsSameAllStages is drawn even when it is not active.
                If StageSegments(idx).IsActive(stageIndex) = True Or StageSegments(idx).IsSameAllStages = True Then


                    Dim loadScale As Single
                    Dim loadPt1 As New System.Drawing.Point
                    Dim basePt1 As New System.Drawing.Point
                    Dim basePt2 As New System.Drawing.Point
                    Dim loadPt2 As New System.Drawing.Point

                    'ΦΟΡΤΙΟ Qxs
                    loadScale = Math.Max(diameter, 2.4 / info.Span / scaleX) * info.Span / 2
                    p.Color = System.Drawing.Color.Red


                    Dim offX, offZ As Single


                    ' The base line runs parallel to the axis at half the diameter times Span. The
                    ' load point moves away from it by the start components Qxs and Qzs, each a
                    ' fraction of maxLoad.
                    offX = -diameter * info.Span / 2 * dirX - loadScale * StageSegments(idx).Qxs(stageIndex) / maxLoad
                    offZ = StageSegments(idx).Li(stageIndex) - pile.Z - loadScale * StageSegments(idx).Qzs(stageIndex) / maxLoad

                    ' This rotates the offset (offX, offZ) by the angle and adds it to the origin
                    ' shifted to the reference edge. X is offX·cos − offZ·sin, Y is offZ·cos +
                    ' offX·sin, and each term is scaled to pixels. Assigning to Point converts to
                    ' Integer.
                    loadPt1.X = originX + -refX * dirX * scaleX + offX * scaleX * Math.Cos(angle / 180 * Math.PI) -
                                   offZ * scaleX * Math.Sin(angle / 180 * Math.PI)

                    loadPt1.Y = originY + -refY * dirY * scaleY + offZ * scaleY * Math.Cos(angle / 180 * Math.PI) +
                                   offX * scaleX * Math.Sin(angle / 180 * Math.PI)


                    offX = -diameter * info.Span / 2 * dirX
                    offZ = StageSegments(idx).Li(stageIndex) - pile.Z

                    basePt1.X = originX + -refX * dirX * scaleX + offX * scaleX * Math.Cos(angle / 180 * Math.PI) -
                                   offZ * scaleX * Math.Sin(angle / 180 * Math.PI)

                    basePt1.Y = originY + -refY * dirY * scaleY + offZ * scaleY * Math.Cos(angle / 180 * Math.PI) +
                                   offX * scaleX * Math.Sin(angle / 180 * Math.PI)


                    ' The end of the segment uses Lf with the end components Qxf and Qzf,
                    ' mirroring the start point above.
                    offX = -diameter * info.Span / 2 * dirX - loadScale * StageSegments(idx).Qxf(stageIndex) / maxLoad
                    offZ = StageSegments(idx).Lf(stageIndex) - pile.Z - loadScale * StageSegments(idx).Qzf(stageIndex) / maxLoad

                    loadPt2.X = originX + -refX * dirX * scaleX + offX * scaleX * Math.Cos(angle / 180 * Math.PI) -
                                   offZ * scaleX * Math.Sin(angle / 180 * Math.PI)

                    loadPt2.Y = originY + -refY * dirY * scaleY + offZ * scaleY * Math.Cos(angle / 180 * Math.PI) +
                                   offX * scaleX * Math.Sin(angle / 180 * Math.PI)


                    offX = -diameter * info.Span / 2 * dirX
                    offZ = StageSegments(idx).Lf(stageIndex) - pile.Z

                    basePt2.X = originX + -refX * dirX * scaleX + offX * scaleX * Math.Cos(angle / 180 * Math.PI) -
                                   offZ * scaleX * Math.Sin(angle / 180 * Math.PI)

                    basePt2.Y = originY + -refY * dirY * scaleY + offZ * scaleY * Math.Cos(angle / 180 * Math.PI) +
                                   offX * scaleX * Math.Sin(angle / 180 * Math.PI)

                    Dim style As GraphDrawing2.SeriesStyle
                    style.MarkerSize = 2
                    p.Width = 2.0F
                    p.Color = System.Drawing.Color.Red
                    p.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid


                    '20Feb2011
                    style.LineColor = System.Drawing.Color.Red
                    style.BackColor = System.Drawing.Color.White
                    style.UseBackColor = True
                    style.MarkerSize = 2
                    style.LineWidth = 2


                    ' p is reset to red for every segment before this step, so the alpha is
                    ' applied once per segment and never compounded.
                    If useAlpha = True Then

                        p.Color = System.Drawing.Color.FromArgb(alpha, p.Color.R, p.Color.G, p.Color.B)
                        q.Color = System.Drawing.Color.FromArgb(alpha, q.Color.R, q.Color.G, q.Color.B)

                    End If

                    drawTrapLoad(gr, loadPt1, basePt1, loadPt2, basePt2, p, labelFont)


                    Dim magnitude As Double
                    ' The label is the resultant of the x and z start components, rounded to 3
                    ' decimals and followed by the info.Material text.
                    magnitude = Math.Sqrt(Math.Pow(StageSegments(idx).Qxs(stageIndex), 2) + Math.Pow(StageSegments(idx).Qzs(stageIndex), 2))

                    Dim label As String


                    'σχεδιαση κειμενου
                    Dim textHeight, textWidth As Double
                    label = Math.Round(magnitude, 3) & info.Material
                    textWidth = gr.MeasureString(label, labelFont).Width
                    textHeight = gr.MeasureString(label, labelFont).Height

                    Dim textBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Red)

                    ' The label box is centred on the load point at the start of the segment.
                    gr.DrawString(label, labelFont, textBrush, New System.Drawing.RectangleF(loadPt1.X - 0.5 * textWidth, loadPt1.Y - textHeight / 2, textWidth, textHeight))


                    'τωρα το δευτερο
                    magnitude = Math.Sqrt(Math.Pow(StageSegments(idx).Qxf(stageIndex), 2) + Math.Pow(StageSegments(idx).Qzf(stageIndex), 2))


                    label = Math.Round(magnitude, 3) & info.Material
                    textWidth = gr.MeasureString(label, labelFont).Width
                    textHeight = gr.MeasureString(label, labelFont).Height

                    gr.DrawString(label, labelFont, textBrush, New System.Drawing.RectangleF(loadPt2.X - 0.5 * textWidth, loadPt2.Y - textHeight / 2, textWidth, textHeight))
                    ' The text brush is created and disposed once for each drawn segment. The pen
                    ' p and the brush q are disposed only after the loop.
                    textBrush.Dispose()

                End If

            Next
            p.Dispose()
            q.Dispose()

        End Sub


        ''' <summary>
        ''' Fills the quadrilateral first, so the outline drawn afterwards stays on top. The two end
        ''' lines, from load point to base point, use a red arrow pen whose cap sits at the base
        ''' end. The base line and the load line use the caller's linePen.
        ''' </summary>
        Public Sub drawTrapLoad(ByRef gr As System.Drawing.Graphics, ByRef loadStart As Point, ByRef baseStart As Point, ByRef loadEnd As Point, ByRef baseEnd As Point, ByVal linePen As Pen, ByRef labelFont As System.Drawing.Font)

            Dim arrowPen As New System.Drawing.Pen(System.Drawing.Color.Red, 2.0F)

            ' The arrowhead is a triangle in cap units with its tip at the origin. A custom cap
            ' scales with the pen width, which is 2 here.
            Dim arrowHead As New System.Drawing.Drawing2D.GraphicsPath()
            arrowHead.AddLine(0, 0, 2, -2)
            arrowHead.AddLine(0, 0, -2, -2)
            arrowHead.AddLine(-2, -2, 2, -2)
            Dim arrowCap As New System.Drawing.Drawing2D.CustomLineCap(arrowHead, Nothing)
            arrowPen.CustomEndCap = arrowCap


            Dim fillBrush As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(78, 165, 165, 0))

            ' The points go around the shape in order (load start, base start, base end, load
            ' end), which keeps the polygon from crossing itself.
            Dim trapezoidalLoad(3) As Point

            trapezoidalLoad(0) = loadStart
            trapezoidalLoad(1) = baseStart
            trapezoidalLoad(2) = baseEnd
            trapezoidalLoad(3) = loadEnd

            gr.FillPolygon(fillBrush, trapezoidalLoad)


            gr.DrawLine(arrowPen, loadStart, baseStart)
            gr.DrawLine(linePen, baseStart, baseEnd)
            gr.DrawLine(arrowPen, loadEnd, baseEnd)
            gr.DrawLine(linePen, loadStart, loadEnd)
            ' Every GDI object created in this method is disposed here. linePen belongs to the
            ' caller and is left alone.
            arrowPen.Dispose()
            arrowCap.Dispose()
            arrowHead.Dispose()
            fillBrush.Dispose()

        End Sub


        'FILE OPERATIONS - FILE OPERATIONS - FILE OPERATIONS - FILE OPERATIONS

        'Write To XML
        Public Sub AddStage()
            ' An index of -1 makes EditStages append a copy of each segment's last stage.
            EditStages(-1, True)
        End Sub
        Public Sub InsertStage(ByVal index As Integer)
            EditStages(index, True)
        End Sub
        Public Sub DeleteStage(ByVal index As Integer)
            EditStages(index, False)
        End Sub
        ''' <summary>
        ''' Copies every per-stage value from fromStage into toStage in both lists, skipping any
        ''' list that is Nothing. The arrays are not resized, so toStage must already exist in every
        ''' segment.
        ''' </summary>
        Public Sub CopyStage(ByVal fromStage As Integer, ByVal toStage As Integer)
            For Each list As List(Of Loads.StagedLoad) In {Segments, StageSegments}
                If list Is Nothing Then Continue For
                For Each s As Loads.StagedLoad In list
                    s.Qxs(toStage) = s.Qxs(fromStage)
                    s.Qxf(toStage) = s.Qxf(fromStage)
                    s.Qys(toStage) = s.Qys(fromStage)
                    s.Qyf(toStage) = s.Qyf(fromStage)
                    s.Qzs(toStage) = s.Qzs(fromStage)
                    s.Qzf(toStage) = s.Qzf(fromStage)
                    s.Li(toStage) = s.Li(fromStage)
                    s.Lf(toStage) = s.Lf(fromStage)
                    s.IsActive(toStage) = s.IsActive(fromStage)
                Next
            Next
        End Sub
        'index -1 adds a copy of the last stage; otherwise a copy of stage index is inserted before it, or stage index is removed
        Private Sub EditStages(ByVal index As Integer, ByVal insert As Boolean)
            ' Both lists are edited in exactly the same way so that stage numbers stay aligned
            ' between the base and factored loads.
            For Each list As List(Of Loads.StagedLoad) In {Segments, StageSegments}
                If list Is Nothing Then Continue For
                For Each s As Loads.StagedLoad In list
                    ' For example, with an IsActive upper bound of 3 and index -1, i is 3 and at
                    ' is 4, so stage 3 is copied to the end. With index 1, a copy of stage 1 goes
                    ' in at 1 and the old stage 1 moves to 2.
                    Dim i As Integer = If(index < 0, s.IsActive.GetUpperBound(0), index)
                    Dim at As Integer = If(index < 0, i + 1, i)
                    If insert Then
                        ' Each value is read before its array grows, so the copy is of the
                        ' original stage. All nine arrays change together so they keep the same
                        ' length.
                        GeometryHelpers.Array_InsertPoint(s.Qxs, s.Qxs(i), at)
                        GeometryHelpers.Array_InsertPoint(s.Qxf, s.Qxf(i), at)
                        GeometryHelpers.Array_InsertPoint(s.Qys, s.Qys(i), at)
                        GeometryHelpers.Array_InsertPoint(s.Qyf, s.Qyf(i), at)
                        GeometryHelpers.Array_InsertPoint(s.Qzs, s.Qzs(i), at)
                        GeometryHelpers.Array_InsertPoint(s.Qzf, s.Qzf(i), at)
                        GeometryHelpers.Array_InsertPoint(s.Li, s.Li(i), at)
                        GeometryHelpers.Array_InsertPoint(s.Lf, s.Lf(i), at)
                        GeometryHelpers.Array_InsertPoint(s.IsActive, s.IsActive(i), at)
                    Else
                        GeometryHelpers.Array_RemoveItem(s.Qxs, i)
                        GeometryHelpers.Array_RemoveItem(s.Qxf, i)
                        GeometryHelpers.Array_RemoveItem(s.Qys, i)
                        GeometryHelpers.Array_RemoveItem(s.Qyf, i)
                        GeometryHelpers.Array_RemoveItem(s.Qzs, i)
                        GeometryHelpers.Array_RemoveItem(s.Qzf, i)
                        GeometryHelpers.Array_RemoveItem(s.Li, i)
                        GeometryHelpers.Array_RemoveItem(s.Lf, i)
                        GeometryHelpers.Array_RemoveItem(s.IsActive, i)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Only Segments is saved; ReadFromXML rebuilds StageSegments from it. The total element
        ''' stores the last index rather than the count, so 3 segments write 2, and a Nothing list
        ''' writes -1 with no Loads element.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)

            x.WriteStartElement("Structure_Loads")


            x.WriteAttributeString("Index", ID)

            Dim total As Integer = -1
            If Me.Segments Is Nothing = False Then total = Me.Segments.Count - 1

            x.WriteElementString("Structure_Loads_Total_External_Loads", total)

            If total >= 0 Then


                x.WriteStartElement("Structure_Loads_Loads")

                For i = 0 To total

                    Segments(i).WriteToXML(x, i)

                Next

                x.WriteEndElement()

            End If


            x.WriteEndElement()


        End Sub

        'Read From XML
        Public Sub ReadFromXML(ByRef xl As XmlNode)


            Dim TOTAL_EXTERNAL_LOADS As Integer


            ' Segments must already exist, because it is cleared here rather than created.
            Me.Segments.Clear()


            Dim index As Integer

            Dim nd1 As XmlNode

            For Each nd1 In xl.ChildNodes

                Dim nd2 As XmlNode

                Select Case nd1.LocalName
                    Case "Structure_Loads_Total_External_Loads"
                        TOTAL_EXTERNAL_LOADS = nd1.InnerText


                    Case "Structure_Loads_Loads"

                        For Each nd2 In nd1.ChildNodes

                            Select Case nd2.LocalName
                                Case "lCopyArray"
                                    ' The ID is used as a list index right after an item is added.
                                    ' For example, the element with ID 1 is read into Segments(1)
                                    ' once Count reaches 2. This only lines up when the IDs arrive
                                    ' as 0, 1, 2 in order, which is how WriteToXML numbers them.
                                    index = nd2.Attributes("ID").InnerText
                                    Me.Segments.Add(New Loads.StagedLoad)
                                    Segments(index).ReadFromXML(nd2)

                            End Select
                        Next

                End Select


            Next


            ' Rebuilt as one copyme result per segment, in the same order, so StageSegments(i)
            ' pairs with Segments(i) again.
            StageSegments.Clear()


            For index = 0 To Me.Segments.Count - 1

                StageSegments.Add(
                DirectCast(Me.Segments(index).copyme, Loads.StagedLoad)
                )       'obliged to copy me
            Next


        End Sub

    End Class


End Module
