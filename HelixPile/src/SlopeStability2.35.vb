Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Picks one force-to-pixel scale for the whole set of slices, then draws each slice's left
        ''' edge. When DrawForces is set it adds force leaders per slice; otherwise it draws
        ''' slice-number badges and hands the base-stress drawing to each Slice through
        ''' DrawBaseStresses. Gr, DP and the pens come from the caller, and the pens are used as
        ''' given.
        ''' </summary>
        Public Sub Draw_SlipSlices(ByRef Gr As Graphics, ByRef S As SlopeAnalysis, ByRef DP As GraphDrawing2.GraphSettings, IMP_X_Offset As Double, IMP_Y_Offset As Double, ByRef DrawForces As Boolean, ByRef DrawWeights As Boolean, ByRef DrawWf As Boolean, ByRef DrawArrows As Boolean, ByRef DrawLineLoads As Boolean, ByRef DrawSliceCounterclockwise As Boolean, ByRef LinePen As Pen, ByRef DotPen As Pen)
            Dim J As Integer
            Dim LastSlice As Integer

            ' LastSlice is the upper bound that every slice loop below runs to.
            LastSlice = S.Slices.GetUpperBound(BinaryResources.GetInt(1))
            Dim XLeft As Integer, XRight As Integer, YBottom As Integer, YTop As Integer, YMid As Integer, XCenter As Integer, YCenter As Integer
            Dim YTemp As Integer
            ' This font and brush are only used for the numbered slice badges in the non-force
            ' branch. The brush is also passed on to DrawBaseStresses.
            Dim SliceNumberictFont As New Font(TextDecoder.Decode("Times New Roman", 63559), BinaryResources.GetFloat(7), FontStyle.Regular), SliceNumbericBrush As New SolidBrush(Color.Black)
            ' ScaleX and ScaleY turn model units into pixels. ForceScale starts from a resource
            ' value, but both branches below overwrite it before anything is drawn.
            Dim ScaleX As Double = DP.XScale, ScaleY As Double = DP.YScale, ForceScale As Double = BinaryResources.GetDouble(1)
            Dim text As String
            Dim LeaderLength As Integer, PreviousLength As Integer
            Dim Angle As Double
            Dim Factor As Double
            Dim OffsetY As Double
            Dim CircleSize As Single, CircleRadius As Single
            Dim DrawStart As Boolean, DrawEnd As Boolean
            Dim sizeLocal As SizeF

            Dim DR_Side_Lock As Integer
            ' The DR_Side of the single slice at index BinaryResources.GetInt(1) decides the arrow
            ' direction for every slice. Only the value -1 changes anything, at the EffectiveForce
            ' arrows.
            DR_Side_Lock = S.Slices(BinaryResources.GetInt(1)).DR_Side
            ' Factor only ever goes down through Math.Min in the loops below. It ends as the
            ' tightest length-to-force ratio over all slices, so the longest leader stays in
            ' proportion to its slice.
            Factor = BinaryResources.GetDouble(88)
            If DrawForces Then
                For J = BinaryResources.GetInt(1) To LastSlice
                    ' Only slices whose EffectiveForce differs from BinaryResources.GetDouble(8)
                    ' take part in the ratio.
                    If S.Slices(J).EffectiveForce <> BinaryResources.GetDouble(8) Then
                        ' Example: with coefficient c, a slice of Length 2 and force 100 gives
                        ' c*0.02, and a slice of Length 2 and force 400 gives c*0.005. The second
                        ' value wins, so the largest force relative to slice length sets the
                        ' scale. Math.Abs keeps negative forces from making Factor negative.
                        Factor = Math.Min(Factor, Math.Abs(BinaryResources.GetDouble(234) * S.Slices(J).Length / S.Slices(J).EffectiveForce))
                    End If
                    If (S.Slices(J).LoadFactor > BinaryResources.GetDouble(8)) Then
                        ' Both heights are rounded to BinaryResources.GetInt(2) digits before
                        ' comparing, so near-equal heights count as equal and that slice adds no
                        ' height-based limit.
                        If Math.Round(S.Slices(J).RightHead, BinaryResources.GetInt(2)) <> Math.Round(S.Slices(J).BottomLevel, BinaryResources.GetInt(2)) Then
                            ' This is a second limit based on the slice's vertical extent
                            ' RightHead-BottomLevel against LoadFactor. The smaller of the two
                            ' limits governs.
                            Factor = Math.Min(Factor, Math.Abs(BinaryResources.GetDouble(17) * (S.Slices(J).RightHead - S.Slices(J).BottomLevel) / S.Slices(J).LoadFactor))
                        End If
                    End If
                Next
                ' Every leader length below is ForceScale times a force, so a force of F draws as
                ' Factor*ScaleY*F pixels.
                ForceScale = Factor * ScaleY
            Else
                ' The non-force branch follows the same scheme, but uses Reaction and
                ' LeftAnchorForce in place of EffectiveForce and LoadFactor.
                For J = BinaryResources.GetInt(1) To LastSlice
                    If S.Slices(J).Reaction <> BinaryResources.GetDouble(8) Then
                        Factor = Math.Min(Factor, Math.Abs(BinaryResources.GetDouble(234) * S.Slices(J).Length / S.Slices(J).Reaction))
                    End If
                    If (S.Slices(J).LeftAnchorForce > BinaryResources.GetDouble(8)) Then
                        If Math.Round(S.Slices(J).RightHead, BinaryResources.GetInt(2)) <> Math.Round(S.Slices(J).BottomLevel, BinaryResources.GetInt(2)) Then
                            Factor = Math.Min(Factor, Math.Abs(BinaryResources.GetDouble(17) * (S.Slices(J).RightHead - S.Slices(J).BottomLevel) / S.Slices(J).LeftAnchorForce))
                        End If
                    End If
                Next
                ' Only this branch has a floor on Factor. It keeps leaders from shrinking below
                ' the BinaryResources.GetDouble(241) ratio when forces are very large.
                If Factor < BinaryResources.GetDouble(241) Then Factor = BinaryResources.GetDouble(241)
                ForceScale = Factor * ScaleY
            End If
            If DrawForces Then
                For J = BinaryResources.GetInt(1) To LastSlice
                    ' With DrawLineLoads off, every slice is drawn. With it on, only slices whose
                    ' Material is highlighted are drawn.
                    If Not (DrawLineLoads) OrElse S.Slices(J).Material.IsHighlighted Then
                        ' Screen y grows downward, so heights are measured down from DP.Ymax.
                        ' Example: offset 10, Ymax 50, LeftHead 40 and ScaleY 5 gives 10+(50-40)*5
                        ' = 60 pixels.
                        YTop = IMP_Y_Offset + (DP.Ymax - S.Slices(J).LeftHead) * ScaleY
                        YBottom = IMP_Y_Offset + (DP.Ymax - S.Slices(J).BottomLeftY) * ScaleY
                        YTemp = IMP_Y_Offset + (DP.Ymax - S.Slices(J).RightHead) * ScaleY
                        YTemp = IMP_Y_Offset + (DP.Ymax - S.Slices(J).BottomLevel) * ScaleY

                        ' YMid anchors the weight and base-force leaders at a height taken from
                        ' the two base heights, BottomLeftY and BottomLevel.
                        YMid = IMP_Y_Offset + (DP.Ymax - ((S.Slices(J).BottomLeftY + S.Slices(J).BottomLevel) * BinaryResources.GetDouble(17))) * ScaleY

                        ' X is measured from DP.Xmin, so a slice at Xmin lands exactly at
                        ' IMP_X_Offset.
                        XLeft = IMP_X_Offset + (S.Slices(J).LeftX - DP.Xmin) * ScaleX
                        XRight = IMP_X_Offset + (S.Slices(J).RightX - DP.Xmin) * ScaleX

                        ' Only the left edge of each slice is drawn here. The right edge of one
                        ' slice is the left edge of the next, and the outer boundary comes from
                        ' Draw_SlipSurface.
                        Gr.DrawLine(LinePen, XLeft, YBottom, XLeft, YTop)

                        YTemp = (YBottom + YTop) / BinaryResources.GetDouble(11)

                        ' Assigning the Double result to an Integer rounds it to a whole pixel.
                        XCenter = BinaryResources.GetDouble(17) * (XLeft + XRight)
                        ' YCenter combines all four corner heights of the slice, so the LoadFactor
                        ' leader starts inside the slice body.
                        YCenter = IMP_Y_Offset + (DP.Ymax - BinaryResources.GetDouble(1) * (S.Slices(J).LeftHead + S.Slices(J).BottomLeftY + S.Slices(J).BottomLevel + S.Slices(J).RightHead)) * ScaleY

                        ' Any exception while sizing or drawing this leader is swallowed, so the
                        ' other leaders and slices are still drawn. An example is a rounded length
                        ' too large for Integer.
                        Try

                            ' Math.Round returns a Double, which is converted to Integer here. An
                            ' overflow in that conversion lands in the Catch below.
                            LeaderLength = Math.Round(ForceScale * S.Slices(J).LoadFactor)
                            ' The rounded value is turned into the label text by implicit
                            ' conversion to String.
                            text = Math.Round(S.Slices(J).LoadFactor, BinaryResources.GetInt(0))

                            GraphDrawing2.DrawLeader(Gr, XCenter, YCenter, LeaderLength, BinaryResources.GetDouble(12), BinaryResources.GetDouble(60), BinaryResources.GetDouble(8), text, Pens.Red, UnitConversions.TitleFont)
                        Catch ex As Exception

                        End Try

                        If DrawWeights Then

                            Try
                                ' The weight leader uses Area times ForceScale. It starts at
                                ' XCenter and YMid, at an angle offset from the slice's BaseAngle.
                                LeaderLength = Math.Round(ForceScale * S.Slices(J).Area)
                                text = Math.Round(S.Slices(J).Area, BinaryResources.GetInt(0))
                                Angle = S.Slices(J).BaseAngle - BinaryResources.GetDouble(12)
                                GraphDrawing2.DrawLeader(Gr, XCenter, YMid, LeaderLength, Angle, BinaryResources.GetDouble(60), BinaryResources.GetDouble(8), text, Pens.Red, UnitConversions.TitleFont)
                                ' PreviousLength is remembered so the base-shear leader can be
                                ' drawn after the weight leader. When DrawWeights is off, it and
                                ' Angle keep whatever an earlier slice or step left in them.
                                PreviousLength = LeaderLength
                            Catch ex As Exception
                            End Try
                        End If

                        If DrawWf Then
                            Try
                                LeaderLength = Math.Round(ForceScale * S.Slices(J).BaseShearForce)
                                ' Forces that round to zero pixels draw nothing, which avoids an
                                ' empty leader with a label.
                                If LeaderLength <> 0 Then
                                    text = Math.Round(S.Slices(J).BaseShearForce, BinaryResources.GetInt(0))
                                    ' The base-shear leader is shifted BinaryResources.GetInt(3)
                                    ' pixels to the right, so it sits beside the weight leader
                                    ' along the same Angle.
                                    GraphDrawing2.DrawLeader(Gr, XCenter + BinaryResources.GetInt(3), YMid, LeaderLength, Angle, BinaryResources.GetDouble(60), PreviousLength, text, Pens.Blue, UnitConversions.TitleFont)
                                End If
                            Catch ex As Exception
                            End Try
                        End If

                        If DrawArrows Then

                            Try
                                LeaderLength = Math.Round(ForceScale * S.Slices(J).EffectiveForce)
                                If LeaderLength <> 0 Then
                                    Angle = S.Slices(J).BaseAngle
                                    ' When the locked side is -1, every arrow is rotated by
                                    ' BinaryResources.GetDouble(10) from the base angle.
                                    If DR_Side_Lock = -1 Then Angle = S.Slices(J).BaseAngle + BinaryResources.GetDouble(10)

                                    text = Math.Round(S.Slices(J).EffectiveForce, BinaryResources.GetInt(0))
                                    ' Factor is reused here as the x offset of the arrow start.
                                    ' ForceScale was already fixed, so the scale is unaffected.
                                    ' The start point is moved along the arrow direction by a
                                    ' share of its length.
                                    Factor = LeaderLength * BinaryResources.GetDouble(17) * Math.Cos(Angle)
                                    OffsetY = LeaderLength * BinaryResources.GetDouble(17) * Math.Sin(Angle) + BinaryResources.GetDouble(60)

                                    GraphDrawing2.DrawLeader(Gr, XCenter + Factor, YMid + OffsetY, LeaderLength, Angle, BinaryResources.GetDouble(60), BinaryResources.GetDouble(8), text, Pens.Black, UnitConversions.TitleFont)
                                End If
                            Catch ex As Exception
                            End Try
                        End If

                        ' The side-force leaders on the slice edges appear only when the global
                        ' ShowFootingLabels flag is set.
                        If SupportDrawingModule.ShowFootingLabels = True Then
                            ' The left-edge leader is drawn when ExtraLoadX exceeds
                            ' BinaryResources.GetDouble(8), or when InterSliceForceLeft equals it.
                            ' The If(...,1,0) expression turns that equality into a number
                            ' compared with BinaryResources.GetInt(1).
                            If S.Slices(J).ExtraLoadX > BinaryResources.GetDouble(8) Or If(S.Slices(J).InterSliceForceLeft = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                                Dim YAnchor As Integer, Magnitude As Double
                                ' The leader is anchored on the left edge, at the height Chi
                                ' mapped through the same y transform.
                                YAnchor = IMP_Y_Offset + (DP.Ymax - S.Slices(J).Chi) * ScaleY
                                ' The direction comes from the ratio of the two components.
                                ' Example: InterSliceForceLeft 3 and ExtraLoadX 4 give Atan(0.75)
                                ' ≈ 0.6435 rad. Atan alone only returns angles between -π/2 and
                                ' π/2, whatever the signs of the components.
                                Angle = Math.Atan(S.Slices(J).InterSliceForceLeft / S.Slices(J).ExtraLoadX)
                                Magnitude = Math.Sqrt(S.Slices(J).ExtraLoadX ^ BinaryResources.GetDouble(11) + S.Slices(J).InterSliceForceLeft ^ BinaryResources.GetDouble(11))
                                ' A fixed decoded label is the default. The numeric magnitude
                                ' replaces it only when DrawLineLoads is set.
                                text = TextDecoder.Decode("ds_ro", 61194)
                                If DrawLineLoads Then text = Math.Round(Magnitude, BinaryResources.GetInt(0))
                                ' Assigning this to an Integer rounds the length. Unlike the
                                ' leaders above, this block has no Try, so a failure here leaves
                                ' the method.
                                LeaderLength = Magnitude * ForceScale
                                GraphDrawing2.DrawLeader(Gr, XLeft, YAnchor, LeaderLength, Angle, BinaryResources.GetDouble(43), BinaryResources.GetDouble(8), text, Pens.Black, UnitConversions.TitleFont)
                            End If
                            If (S.Slices(J).BottomShift > BinaryResources.GetDouble(8) Or If(S.Slices(J).LeftLoad = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Then
                                Dim YAnchor As Integer, Magnitude As Double
                                ' The right-edge leader mirrors the left one. It is anchored at
                                ' the height Psi on XRight and uses BottomShift and LeftLoad as
                                ' its components.
                                YAnchor = IMP_Y_Offset + (DP.Ymax - S.Slices(J).Psi) * ScaleY
                                Angle = Math.Atan(S.Slices(J).LeftLoad / S.Slices(J).BottomShift)
                                ' Adding BinaryResources.GetDouble(10) turns this leader relative
                                ' to the left-edge one, whose Atan angle is used unchanged.
                                Angle = Angle + BinaryResources.GetDouble(10)
                                Magnitude = Math.Sqrt(S.Slices(J).BottomShift ^ BinaryResources.GetDouble(11) + S.Slices(J).LeftLoad ^ BinaryResources.GetDouble(11))
                                text = TextDecoder.Decode("ds_ro", 61194)
                                If DrawLineLoads Then text = Math.Round(Magnitude, BinaryResources.GetInt(0))
                                LeaderLength = Magnitude * ForceScale
                                GraphDrawing2.DrawLeader(Gr, XRight, YAnchor, LeaderLength, Angle, BinaryResources.GetDouble(43), BinaryResources.GetDouble(8), text, Pens.Violet, UnitConversions.TitleFont)
                            End If

                        End If
                    End If
                Next
            Else
                ' Without DrawForces, each slice gets its left edge, an optional number badge and
                ' its own base-stress drawing.
                For J = BinaryResources.GetInt(1) To LastSlice
                    If Not (DrawLineLoads) OrElse S.Slices(J).Material.IsHighlighted Then
                        YTop = IMP_Y_Offset + (DP.Ymax - S.Slices(J).LeftHead) * ScaleY
                        YBottom = IMP_Y_Offset + (DP.Ymax - S.Slices(J).BottomLeftY) * ScaleY
                        YTemp = IMP_Y_Offset + (DP.Ymax - S.Slices(J).RightHead) * ScaleY
                        YTemp = IMP_Y_Offset + (DP.Ymax - S.Slices(J).BottomLevel) * ScaleY

                        YMid = IMP_Y_Offset + (DP.Ymax - ((S.Slices(J).BottomLeftY + S.Slices(J).BottomLevel) * BinaryResources.GetDouble(17))) * ScaleY

                        XLeft = IMP_X_Offset + (S.Slices(J).LeftX - DP.Xmin) * ScaleX
                        XRight = IMP_X_Offset + (S.Slices(J).RightX - DP.Xmin) * ScaleX

                        Gr.DrawLine(LinePen, XLeft, YBottom, XLeft, YTop)
                        YTemp = (YBottom + YTop) / BinaryResources.GetDouble(11)
                        ' With DrawLineLoads, each drawn slice gets a yellow circular badge
                        ' showing its index J.
                        If DrawLineLoads Then
                            XCenter = BinaryResources.GetDouble(17) * (XLeft + XRight)
                            YCenter = IMP_Y_Offset + (DP.Ymax - BinaryResources.GetDouble(1) * (S.Slices(J).LeftHead + S.Slices(J).BottomLeftY + S.Slices(J).BottomLevel + S.Slices(J).RightHead)) * ScaleY
                            ' The text is measured with a layout width of
                            ' BinaryResources.GetInt(26), so the badge can be sized to the number.
                            sizeLocal = Gr.MeasureString(J.ToString, SliceNumberictFont, BinaryResources.GetInt(26))
                            ' The diameter is the larger text dimension plus padding. Example:
                            ' text 12 wide and 14 high gives 14 plus BinaryResources.GetFloat(2).
                            CircleSize = Math.Max(sizeLocal.Width, sizeLocal.Height) + BinaryResources.GetFloat(2)
                            CircleRadius = CircleSize / BinaryResources.GetFloat(2)
                            ' The fill comes before the outline so the DotPen border stays visible
                            ' on top of the yellow.
                            Gr.FillEllipse(Brushes.Yellow, XCenter - CircleRadius, YCenter - CircleRadius, CircleSize, CircleSize)
                            Gr.DrawEllipse(DotPen, XCenter - CircleRadius, YCenter - CircleRadius, CircleSize, CircleSize)
                            ' The text is offset by part of its measured size so it sits over the
                            ' badge centre.
                            Gr.DrawString(J, SliceNumberictFont, SliceNumbericBrush, XCenter - sizeLocal.Width * BinaryResources.GetDouble(17), YCenter - sizeLocal.Height * BinaryResources.GetDouble(17))
                            ' In badge mode every drawn slice is told to draw both its start and
                            ' its end.
                            If DrawWf Then
                                DrawStart = True
                                DrawEnd = True
                            End If

                        ElseIf DrawWf Then
                            ' Without badges, only the slice with J = 0 gets DrawStart, and only
                            ' the slice at LastSlice gets DrawEnd. If there is a single slice, J =
                            ' 0 is also LastSlice, so it gets DrawEnd only. When neither
                            ' DrawLineLoads nor DrawWf is set, DrawStart and DrawEnd keep their
                            ' last values.
                            DrawStart = False
                            DrawEnd = False
                            If J = 0 Then DrawStart = True
                            If J = LastSlice Then
                                DrawStart = False
                                DrawEnd = True
                            End If
                        End If
                        ' ForceScale is passed on so the stresses drawn by the slice share the
                        ' scale worked out above.
                        S.Slices(J).DrawBaseStresses(Gr, IMP_X_Offset, IMP_Y_Offset, DP, DrawWeights, DrawArrows, DrawWf, ForceScale, DrawSliceCounterclockwise, BinaryResources.GetInt(71), UnitConversions.TitleFont, SliceNumbericBrush, DrawStart, DrawEnd)
                    End If
                Next
            End If
        End Sub


        ''' <summary>
        ''' This overload supplies a red pen of width BinaryResources.GetFloat(2) and forwards to
        ''' the pen-taking overload.
        ''' </summary>
        Public Sub Draw_SlipSurface(ByRef Gr As Graphics, ByRef S As SlopeAnalysis, ByRef DP As GraphDrawing2.GraphSettings, IMP_X_Offset As Double, IMP_Y_Offset As Double)
            Dim DPP As New Pen(Color.Red)
            DPP.Width = BinaryResources.GetFloat(2)

            Draw_SlipSurface(Gr, S, DP, IMP_X_Offset, IMP_Y_Offset, DPP)
        End Sub

        ''' <summary>
        ''' The outline is drawn as the left vertical edge, then one base segment per slice to its
        ''' lower right corner, then the right vertical edge. After that, any secondary surface is
        ''' drawn dashed green on top.
        ''' </summary>
        Public Sub Draw_SlipSurface(ByRef Gr As Graphics, ByRef S As SlopeAnalysis, ByRef DP As GraphDrawing2.GraphSettings, IMP_X_Offset As Double, IMP_Y_Offset As Double, ByRef LP As Pen)
            Dim J As Integer
            ' Without slices there is nothing to draw, and the secondary surface is skipped as
            ' well.
            If S.Slices Is Nothing Then Exit Sub
            Dim LastSlice As Integer
            LastSlice = S.Slices.GetUpperBound(BinaryResources.GetInt(1))
            Dim X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer
            Dim ScaleX As Double = DP.XScale, ScaleY As Double = DP.YScale

            If DP.DrawCurve Then
                ' The outline starts at the top of the left edge of slice
                ' BinaryResources.GetInt(1). X1 and X2 match, so this first line is vertical.
                Y2 = IMP_Y_Offset + (DP.Ymax - S.Slices(BinaryResources.GetInt(1)).LeftHead) * ScaleY
                X2 = IMP_X_Offset + (S.Slices(BinaryResources.GetInt(1)).LeftX - DP.Xmin) * ScaleX
                Y1 = IMP_Y_Offset + (DP.Ymax - S.Slices(BinaryResources.GetInt(1)).BottomLeftY) * ScaleY
                X1 = IMP_X_Offset + (S.Slices(BinaryResources.GetInt(1)).LeftX - DP.Xmin) * ScaleX
                Gr.DrawLine(LP, X1, Y1, X2, Y2)
                For J = BinaryResources.GetInt(1) To LastSlice
                    ' Each segment ends at the slice's RightX and BottomLevel, so consecutive
                    ' slices join into one polyline.
                    Y2 = IMP_Y_Offset + (DP.Ymax - S.Slices(J).BottomLevel) * ScaleY
                    X2 = IMP_X_Offset + (S.Slices(J).RightX - DP.Xmin) * ScaleX
                    Gr.DrawLine(LP, X1, Y1, X2, Y2)

                    ' The end point becomes the next start point, so the segments share vertices
                    ' with no gaps.
                    X1 = X2
                    Y1 = Y2
                Next
                ' The closing vertical runs from the last base point, held in Y2, up to RightHead
                ' of LastSlice.
                Y1 = IMP_Y_Offset + (DP.Ymax - S.Slices(LastSlice).RightHead) * ScaleY
                Gr.DrawLine(LP, X1, Y1, X1, Y2)
            End If

            ' The secondary surface is drawn whether or not DP.DrawCurve is set. Any exception
            ' while drawing it is swallowed.
            Try

                If S.Surface2 Is Nothing Then Exit Sub

                Dim p As New Pen(Color.Green) With {.DashStyle = Drawing2D.DashStyle.Dash}

                S.Surface2.Draw(Gr, IMP_X_Offset, IMP_Y_Offset, DP, p)

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' The surface colour is read from a five-stop ramp at the factor of safety's position,
        ''' then the outline is drawn with the shared pen-taking overload.
        ''' </summary>
        Public Sub Draw_SlipSurfaceMSE(ByRef Gr As Graphics, ByRef S As SlopeAnalysis, ByRef DP As GraphDrawing2.GraphSettings, IMP_X_Offset As Double, IMP_Y_Offset As Double)
            ' The colour stops are placed at indices read from BinaryResources and passed in array
            ' order to interpolatedColor.
            Dim DefColors(BinaryResources.GetInt(16) - 1) As Color
            DefColors(BinaryResources.GetInt(1)) = Color.Red
            DefColors(BinaryResources.GetInt(0)) = Color.Orange
            DefColors(BinaryResources.GetInt(3)) = Color.Yellow
            DefColors(BinaryResources.GetInt(2)) = Color.Green
            DefColors(BinaryResources.GetInt(15)) = Color.Blue

            ' The divisor BinaryResources.GetDouble(83) is the same value the legend uses as
            ' MaxValue. So a surface and the legend row for the same value get the same colour.
            Dim Ratio As Double = S.FactorOfSafety / BinaryResources.GetDouble(83)
            ' The alpha comes from BinaryResources.GetInt(377), so surfaces drawn this way share
            ' that opacity.
            Dim pp As New Pen(Color.FromArgb(BinaryResources.GetInt(377), UnitConversions.interpolatedColor(Ratio, DefColors)))
            Draw_SlipSurface(Gr, S, DP, IMP_X_Offset, IMP_Y_Offset, pp)
        End Sub

        ''' <summary>
        ''' Draws a colour legend as a column of rows, one per step from MinValue. Each row is
        ''' filled with the ramp colour for its value, and value labels are thinned when rows are
        ''' short. A closing value and the caption text are drawn at the end.
        ''' </summary>
        Public Shared Sub DrawShadeMeasureWithInterColorUpperLimit1(ByRef Gr As Graphics, ByRef XPos As Integer, ByRef YPos As Integer, ByRef BoxWidth As Integer, ByRef BoxHeight As Integer, ByRef text As String, ByRef NFIF As Font)
            Dim BorderPen As New Pen(Color.Black)
            Dim FillBrush As New SolidBrush(Color.Red)
            Dim TextBrush As New SolidBrush(Color.Black)
            Dim ValueText As String
            Dim i As Integer, BoxX As Integer, RowY As Integer, BoxW As Integer, RowH As Integer, TextX As Integer, Rows As Integer, LabelEvery As Integer, LabelCounter As Integer
            Dim MinValue As Double
            Dim UpperValue As Double
            Dim StepValue As Double
            Dim MaxValue As Double
            ' UpperValue is the smaller of MaxValue and the same resource value, so the row count
            ' comes from that value and the step.
            MaxValue = BinaryResources.GetDouble(83)
            MinValue = BinaryResources.GetDouble(8)
            UpperValue = Math.Min(MaxValue, BinaryResources.GetDouble(83))
            StepValue = BinaryResources.GetDouble(16)
            Dim StepCount As Integer
            ' Assigning the quotient to an Integer rounds the step count to whole rows.
            StepCount = ((UpperValue - MinValue) / BinaryResources.GetDouble(16))
            Dim Fraction As Double

            Try
                Rows = StepCount
                BoxX = XPos
                BoxW = BoxWidth
                TextX = BoxX + BoxWidth + BinaryResources.GetInt(16)
                ' RowH is a whole number of pixels. If Rows is zero, the quotient is infinite and
                ' the Integer conversion throws, and the Catch then ends the legend with nothing
                ' drawn.
                RowH = BoxHeight / Rows
                LabelEvery = BinaryResources.GetInt(0)
                ' When rows are shorter than BinaryResources.GetInt(26) pixels, only every
                ' LabelEvery-th row is labelled. That spacing is capped at
                ' BinaryResources.GetDouble(11).
                If RowH < BinaryResources.GetInt(26) Then LabelEvery = Math.Min(BinaryResources.GetDouble(11), BinaryResources.GetDouble(96) / RowH)
                ' The counter is preloaded one increment short. The first pass then brings it
                ' exactly to LabelEvery, so the first row is always labelled.
                LabelCounter = LabelEvery - BinaryResources.GetInt(0)
                Dim InterColor(BinaryResources.GetInt(16) - 1) As Color
                InterColor(BinaryResources.GetInt(1)) = Color.Red
                InterColor(BinaryResources.GetInt(0)) = Color.Orange
                InterColor(BinaryResources.GetInt(3)) = Color.Yellow
                InterColor(BinaryResources.GetInt(2)) = Color.Green
                InterColor(BinaryResources.GetInt(15)) = Color.Blue
                For i = BinaryResources.GetInt(1) To Rows - BinaryResources.GetInt(0)
                    ' The row value is rounded and then divided by the same divisor
                    ' Draw_SlipSurfaceMSE uses, which keeps legend and surface colours consistent.
                    Fraction = Math.Round(MinValue + i * StepValue, BinaryResources.GetInt(3)) / BinaryResources.GetDouble(83)
                    FillBrush = New SolidBrush(Color.FromArgb(BinaryResources.GetInt(377), UnitConversions.interpolatedColor(Fraction, InterColor)))
                    ' Rows are stacked downward from YPos in steps of RowH.
                    RowY = YPos + RowH * i
                    Gr.FillRectangle(FillBrush, BoxX, RowY, BoxW, RowH)
                    Gr.DrawRectangle(BorderPen, BoxX, RowY, BoxW, RowH)

                    ValueText = Math.Round(MinValue + i * StepValue, BinaryResources.GetInt(3))
                    LabelCounter = LabelCounter + BinaryResources.GetInt(0)
                    If LabelCounter = LabelEvery Then
                        ' The label is lifted by BinaryResources.GetInt(16) pixels, and a tick
                        ' drawn out from the box's right side marks the row boundary it refers to.
                        Gr.DrawString(ValueText, NFIF, TextBrush, TextX, RowY - BinaryResources.GetInt(16))
                        Gr.DrawLine(BorderPen, BoxX + BoxW, RowY, BoxX + BoxW + BinaryResources.GetInt(16), RowY)
                        ' Resetting to BinaryResources.GetInt(1) starts the next counting cycle
                        ' for label thinning.
                        LabelCounter = BinaryResources.GetInt(1)
                    End If
                Next
                ' At or below the BinaryResources.GetDouble(52) threshold the bottom label shows
                ' UpperValue. Above it, the label shows MaxValue behind a decoded prefix.
                If MaxValue <= BinaryResources.GetDouble(52) Then
                    ValueText = Math.Round(UpperValue, BinaryResources.GetInt(3))
                Else
                    ValueText = TextDecoder.Decode("ds_ro", 60657) & Math.Round(MaxValue, BinaryResources.GetInt(3))
                End If
                Gr.DrawString(ValueText, NFIF, TextBrush, TextX, YPos + BoxHeight - BinaryResources.GetInt(16))
                ' The caption goes above and slightly left of the box.
                Gr.DrawString(text, NFIF, TextBrush, XPos - BinaryResources.GetInt(16), YPos - BinaryResources.GetInt(42))
            Catch ex As Exception
            End Try

        End Sub

        Public Sub Draw_SlipSurfaceMSE_Box()
        End Sub

        ''' <summary>
        ''' Copies this analysis into S2, creating S2 when it is Nothing. Scalars are assigned
        ''' directly, and each array group gets freshly allocated arrays that are filled element by
        ''' element. The secondary surface is copied into a new SurfaceLine.
        ''' </summary>
        Public Sub CopyTo(ByRef S2 As SlopeAnalysis)
            Dim i As Integer, UpperBound As Integer

            ' S2 is ByRef, so a newly created instance reaches the caller.
            If S2 Is Nothing Then S2 = New SlopeAnalysis
            S2.BottomElevation = BottomElevation
            S2.CenterY = CenterY
            S2.FactorOfSafety = FactorOfSafety
            S2.HasResult = HasResult
            S2.TotalWeight = TotalWeight

            S2.Cohesion = Cohesion
            S2.ExternalLoad = ExternalLoad
            S2.BaseElevation = BaseElevation
            S2.WallResistance = WallResistance
            S2.BaseLength = BaseLength
            S2.Area = Area

            S2.DrivingSideHelper = DrivingSideHelper

            S2.BaseForce = BaseForce
            S2.Radius = Radius
            S2.LeftForce = LeftForce
            S2.Bias = Bias
            S2.StartPoint = StartPoint
            S2.EndPoint = EndPoint
            S2.CrackDepth = CrackDepth
            S2.StatusText = StatusText
            S2.IsCircular = IsCircular
            S2.HasSurcharge = HasSurcharge
            S2.BackwardEi = BackwardEi
            S2.BaseShearStrength = BaseShearStrength

            Try
                ' A value of -1 marks "no nail data". If NailAxialForces is Nothing or reading its
                ' bound fails, the Else branch clears all seven nail arrays on S2.
                UpperBound = -1
                If NailAxialForces Is Nothing = False Then
                    UpperBound = NailAxialForces.GetUpperBound(BinaryResources.GetInt(1))
                End If

            Catch ex As Exception
            End Try


            ' The length of NailAxialForces sizes every nail array. The other source arrays must
            ' be at least that long, because the copy loop has no Try and an out-of-range index
            ' propagates to the caller.
            If UpperBound >= BinaryResources.GetInt(1) Then
                ReDim S2.NailResults(UpperBound)
                ReDim S2.NailAxialForces(UpperBound)
                ReDim S2.BaseLength2(UpperBound)
                ReDim S2.BaseWidths(UpperBound)
                ReDim S2.ActiveForce(UpperBound)
                ReDim S2.AccumulatedLoad(UpperBound)

                ' NailMatrix keeps its first dimension, sized from BinaryResources.GetInt(16), and
                ' five of its rows are copied by the indices below for each i.
                ReDim S2.NailMatrix(BinaryResources.GetInt(16) - 1, UpperBound)

                For i = BinaryResources.GetInt(1) To UpperBound

                    S2.NailAxialForces(i) = NailAxialForces(i)
                    S2.NailResults(i) = NailResults(i)
                    S2.BaseLength2(i) = BaseLength2(i)
                    S2.BaseWidths(i) = BaseWidths(i)
                    S2.ActiveForce(i) = ActiveForce(i)
                    S2.AccumulatedLoad(i) = AccumulatedLoad(i)

                    S2.NailMatrix(BinaryResources.GetInt(1), i) = NailMatrix(BinaryResources.GetInt(1), i)
                    S2.NailMatrix(BinaryResources.GetInt(0), i) = NailMatrix(BinaryResources.GetInt(0), i)
                    S2.NailMatrix(BinaryResources.GetInt(3), i) = NailMatrix(BinaryResources.GetInt(3), i)
                    S2.NailMatrix(BinaryResources.GetInt(2), i) = NailMatrix(BinaryResources.GetInt(2), i)
                    S2.NailMatrix(BinaryResources.GetInt(15), i) = NailMatrix(BinaryResources.GetInt(15), i)
                Next
            Else
                S2.NailResults = Nothing
                S2.NailAxialForces = Nothing
                S2.BaseLength2 = Nothing
                S2.BaseWidths = Nothing
                S2.ActiveForce = Nothing
                S2.AccumulatedLoad = Nothing
                S2.NailMatrix = Nothing
            End If

            Try
                UpperBound = -1
                If ExtraXs Is Nothing = False Then
                    UpperBound = ExtraXs.GetUpperBound(BinaryResources.GetInt(1))
                End If

            Catch ex As Exception
                ' Any failure reading ExtraXs resets the bound, so the four extra arrays on S2 are
                ' cleared rather than sized from stale data.
                UpperBound = -1
            End Try

            ' The length of ExtraXs sizes all four arrays, so ExtraYs and both earthquake arrays
            ' must be at least that long.
            If UpperBound >= BinaryResources.GetInt(1) Then
                ReDim S2.ExtraXs(UpperBound)
                ReDim S2.EarthquakeVerticalForces(UpperBound)

                ReDim S2.ExtraYs(UpperBound)
                ReDim S2.EarthquakeHorizontalForces(UpperBound)

                For i = BinaryResources.GetInt(1) To UpperBound
                    S2.ExtraXs(i) = ExtraXs(i)
                    S2.EarthquakeVerticalForces(i) = EarthquakeVerticalForces(i)

                    S2.ExtraYs(i) = ExtraYs(i)
                    S2.EarthquakeHorizontalForces(i) = EarthquakeHorizontalForces(i)

                Next
            Else
                S2.ExtraXs = Nothing
                S2.EarthquakeVerticalForces = Nothing
                S2.ExtraYs = Nothing
                S2.EarthquakeHorizontalForces = Nothing
            End If

            Try
                ' With no source surface, S2 keeps its existing SurfaceLine object but loses its
                ' Points. Otherwise S2 gets a new SurfaceLine filled by SurfaceLine.Copy.
                If Surface2 Is Nothing Then
                    If S2.Surface2 IsNot Nothing Then
                        S2.Surface2.Points = Nothing
                    End If
                Else
                    S2.Surface2 = New SurfaceLineModule.SurfaceLine
                    Surface2.Copy(Surface2, S2.Surface2)
                End If

            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Same copy as CopyTo, except the source is S1 and not this instance. Nothing on Me is
        ''' read or changed unless S1 or S2 is Me.
        ''' </summary>
        Public Sub Copy(ByRef S1 As SlopeAnalysis, ByRef S2 As SlopeAnalysis)
            Dim i As Integer, UpperBound As Integer

            If S2 Is Nothing Then S2 = New SlopeAnalysis
            S2.BottomElevation = S1.BottomElevation
            S2.CenterY = S1.CenterY
            S2.FactorOfSafety = S1.FactorOfSafety
            S2.HasResult = S1.HasResult
            S2.TotalWeight = S1.TotalWeight

            S2.Cohesion = S1.Cohesion
            S2.ExternalLoad = S1.ExternalLoad
            S2.BaseElevation = S1.BaseElevation
            S2.WallResistance = S1.WallResistance
            S2.BaseLength = S1.BaseLength
            S2.Area = S1.Area
            S2.DrivingSideHelper = S1.DrivingSideHelper
            S2.BaseForce = S1.BaseForce
            S2.Radius = S1.Radius
            S2.LeftForce = S1.LeftForce
            S2.Bias = S1.Bias
            S2.StartPoint = S1.StartPoint
            S2.EndPoint = S1.EndPoint
            S2.CrackDepth = S1.CrackDepth
            S2.StatusText = S1.StatusText
            S2.IsCircular = S1.IsCircular
            S2.HasSurcharge = S1.HasSurcharge
            S2.BackwardEi = S1.BackwardEi
            S2.BaseShearStrength = S1.BaseShearStrength
            Try
                UpperBound = -1
                If S1.NailAxialForces Is Nothing = False Then
                    UpperBound = S1.NailAxialForces.GetUpperBound(BinaryResources.GetInt(1))
                End If

            Catch ex As Exception
            End Try


            If UpperBound >= BinaryResources.GetInt(1) Then
                ReDim S2.NailResults(UpperBound)
                ReDim S2.NailAxialForces(UpperBound)
                ReDim S2.BaseLength2(UpperBound)
                ReDim S2.BaseWidths(UpperBound)
                ReDim S2.ActiveForce(UpperBound)
                ReDim S2.AccumulatedLoad(UpperBound)

                ReDim S2.NailMatrix(BinaryResources.GetInt(16) - 1, UpperBound)

                For i = BinaryResources.GetInt(1) To UpperBound

                    S2.NailAxialForces(i) = S1.NailAxialForces(i)
                    S2.NailResults(i) = S1.NailResults(i)
                    S2.BaseLength2(i) = S1.BaseLength2(i)
                    S2.BaseWidths(i) = S1.BaseWidths(i)
                    S2.ActiveForce(i) = S1.ActiveForce(i)
                    S2.AccumulatedLoad(i) = S1.AccumulatedLoad(i)

                    S2.NailMatrix(BinaryResources.GetInt(1), i) = S1.NailMatrix(BinaryResources.GetInt(1), i)
                    S2.NailMatrix(BinaryResources.GetInt(0), i) = S1.NailMatrix(BinaryResources.GetInt(0), i)
                    S2.NailMatrix(BinaryResources.GetInt(3), i) = S1.NailMatrix(BinaryResources.GetInt(3), i)
                    S2.NailMatrix(BinaryResources.GetInt(2), i) = S1.NailMatrix(BinaryResources.GetInt(2), i)
                    S2.NailMatrix(BinaryResources.GetInt(15), i) = S1.NailMatrix(BinaryResources.GetInt(15), i)
                Next
            Else
                S2.NailResults = Nothing
                S2.NailAxialForces = Nothing
                S2.BaseLength2 = Nothing
                S2.BaseWidths = Nothing
                S2.ActiveForce = Nothing
                S2.AccumulatedLoad = Nothing
                S2.NailMatrix = Nothing
            End If

            Try
                UpperBound = -1
                If S1.ExtraXs Is Nothing = False Then
                    UpperBound = S1.ExtraXs.GetUpperBound(BinaryResources.GetInt(1))
                End If

            Catch ex As Exception
                UpperBound = -1
            End Try

            If UpperBound >= BinaryResources.GetInt(1) Then
                ReDim S2.ExtraXs(UpperBound)
                ReDim S2.EarthquakeVerticalForces(UpperBound)

                ReDim S2.ExtraYs(UpperBound)
                ReDim S2.EarthquakeHorizontalForces(UpperBound)

                For i = BinaryResources.GetInt(1) To UpperBound
                    S2.ExtraXs(i) = S1.ExtraXs(i)
                    S2.EarthquakeVerticalForces(i) = S1.EarthquakeVerticalForces(i)

                    S2.ExtraYs(i) = S1.ExtraYs(i)
                    S2.EarthquakeHorizontalForces(i) = S1.EarthquakeHorizontalForces(i)

                Next
            Else
                S2.ExtraXs = Nothing
                S2.EarthquakeVerticalForces = Nothing
                S2.ExtraYs = Nothing
                S2.EarthquakeHorizontalForces = Nothing
            End If


            Try
                If S1.Surface2 Is Nothing Then
                    If S2.Surface2 IsNot Nothing Then
                        S2.Surface2.Points = Nothing
                    End If
                Else
                    S2.Surface2 = New SurfaceLineModule.SurfaceLine
                    S1.Surface2.Copy(S1.Surface2, S2.Surface2)
                End If

            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Gives S1 a new slice array sized like this one. Each element is a new Slice built with
        ''' its index and filled through Slice.CopyTo.
        ''' </summary>
        Public Sub CopySlicesTo(ByRef S1 As SlopeAnalysis)
            Dim i As Integer, UpperBound As Integer
            Try
                ' If Slices is Nothing, this throws before UpperBound is assigned, so UpperBound
                ' keeps the Integer default of 0 when the Catch tests it.
                UpperBound = Slices.GetUpperBound(BinaryResources.GetInt(1))
                ReDim S1.Slices(UpperBound)
                For i = BinaryResources.GetInt(1) To UpperBound
                    S1.Slices(i) = New Slice(i)
                    Slices(i).CopyTo(S1.Slices(i))
                Next
            Catch ex As Exception
                ' S1.Slices is set to Nothing only when the bound is below
                ' BinaryResources.GetInt(1). A failure partway through the loop leaves S1 with a
                ' partly filled array.
                If UpperBound < BinaryResources.GetInt(1) Then
                    Try
                        S1.Slices = Nothing
                    Catch Exx As Exception
                    End Try
                End If
            End Try
        End Sub


    End Class

End Module
