Imports System.Drawing.Drawing2D

Partial Module BeamDrawing

    Partial Public Class WallElement

        ''' <summary>
        ''' Function used to draw the moment in the structure
        ''' </summary>
        ''' <param name="g">Graphic where the moment will be drawn</param>
        ''' <param name="wallNumber">Wall number</param>
        ''' <param name="frame">Extremes of the drawing frame</param>
        ''' <param name="scale">Scale</param>
        ''' <param name="leftPixel">X pixel</param>
        ''' <param name="topPixel">Y pixel</param>
        ''' <remarks></remarks>
        Public Sub Draw_Moment(ByRef g As Graphics,
                               ByVal wallNumber As Integer,
                               ByVal frame As GraphDrawing2.GraphSettings,
                               ByVal scale As Double,
                               ByVal leftPixel As Double,
                               ByVal topPixel As Double,
                               ByRef DesignMode As Boolean,
                               ByRef Extremes As GraphDrawing2.GraphSettings,
                               ByRef objFont As Font,
                               ByRef Walls() As WallDesign.Wall,
                               ByRef ProjectInformation As ProjectInfoHelper.ProjectInfo2)
            ' Result arrays such as MomentI, MomentJ, StiffnessMatrix and ModulusTop are indexed
            ' as (node, wallNumber), and Elevations gives the model height of each node.
            ' Everything below is drawn only when frame.DrawCurve is set.
            Dim i As Integer
            Dim pnMOM As New Pen(Color.Black)
            pnMOM.Width = BinaryResources.GetFloat(2)
            Dim TextWidth As Single
            Dim LastX, NewX, LastY, NewY, EndX, CurrY, CurrX, RightX, LabelX As Integer
            Dim sbM As New SolidBrush(Color.Black)
            Dim fillBrush2 As New SolidBrush(Color.Black)
            Dim ColorIntensity As Double
            Dim PixXpground As Double
            Dim PixYpground As Double
            ' Pixels per model unit in each direction; every model-to-pixel conversion below
            ' multiplies by these.
            PixXpground = frame.XScale
            PixYpground = frame.YScale
            Dim MaxMomentI_Index As Integer, MaxMomentJ_Index As Integer
            Dim MaxMomentI As Double, MaxMomentJ As Double
            Dim StrMaxMoment As String
            Dim fillBrush3 As SolidBrush = New SolidBrush(Color.Blue)
            Dim StrMinMoment As String
            ' WallProperty maps the wall number to an index into Walls, so the thickness and the S
            ' divisor come from the same wall definition.
            Dim WallThk As Double = Walls(WallProperty(wallNumber)).Width
            Dim ScaleFactor As Double = Walls(WallProperty(wallNumber)).S
            Dim CurrentWidth As Integer
            Dim IntDivision As Integer = BinaryResources.GetInt(0)

            If frame.DrawCurve Then
                If UnitConversions.ShowMeshLines Then
                    ' Calculate the maximum and min value to identify the correct range
                    MaxMomentI = BinaryResources.GetDouble(8)
                    MaxMomentJ = BinaryResources.GetDouble(8)
                    MaxMomentJ_Index = BinaryResources.GetInt(1)
                    MaxMomentI_Index = BinaryResources.GetInt(1)
                    For i = BinaryResources.GetInt(1) To MomentI.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)

                        If MomentI(i, wallNumber) > MaxMomentI Then
                            MaxMomentI = MomentI(i, wallNumber)
                            MaxMomentI_Index = i
                        End If

                        If MomentI(i, wallNumber) < MaxMomentJ Then
                            MaxMomentJ = MomentI(i, wallNumber)
                            MaxMomentJ_Index = i
                        End If

                        If MomentJ(i, wallNumber) > MaxMomentI Then
                            MaxMomentI = MomentJ(i, wallNumber)
                            MaxMomentI_Index = i
                        End If

                        If MomentJ(i, wallNumber) < MaxMomentJ Then
                            MaxMomentJ = MomentJ(i, wallNumber)
                            MaxMomentJ_Index = i
                        End If

                    Next

                End If

                ' The design-mode color map paints one rectangle per node at the wall's pixel
                ' position, behind the moment curve drawn afterwards.
                Dim myBrush As New GraphicsPath()
                Dim ex As System.Exception
                Dim myNewX, myLeft, myRight, myWidth, myHeight As Integer
                If DesignMode Then
                    ' Color map of the moment compared to the capacity
                    LastX = CInt(leftPixel + (XPosition - frame.Xmin) * PixXpground)
                    myNewX = LastX
                    myLeft = myNewX
                    myRight = CInt(myNewX + WallThk * PixXpground)
                    ' Y grows downward on screen, so the height is measured from frame.Ymax; for
                    ' example, topPixel 20, Ymax 10, elevation 4 and YScale 10 give 20 + 6 * 10 =
                    ' 80.
                    LastY = CInt(topPixel + (frame.Ymax - Elevations(BinaryResources.GetInt(1))) * PixYpground)
                    ' The rectangle width is the wall thickness in pixels, floored at the
                    ' BinaryResources.GetDouble(9) value so that very thin walls stay visible.
                    myWidth = CInt(Math.Max(WallThk * PixXpground, BinaryResources.GetDouble(9)))

                    For i = BinaryResources.GetInt(0) To MomentI.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)

                        CurrY = CInt(topPixel + (frame.Ymax - Elevations(i)) * PixYpground)
                        ' Each cell spans the pixel distance between the previous node and this
                        ' one, with a minimum of BinaryResources.GetInt(2) pixels so that
                        ' coincident nodes still get a visible strip.
                        myHeight = Math.Max(LastY - CurrY, BinaryResources.GetInt(2))

                        Try
                            ' The sign of the moment selects the capacity it is compared with:
                            ' values at or below the BinaryResources.GetDouble(8) threshold use
                            ' StiffnessMatrix, and larger ones use ModulusTop. For example, a
                            ' moment of -150 against a StiffnessMatrix entry of -300 gives an
                            ' intensity of 0.5.
                            If MomentI(i, wallNumber) <= BinaryResources.GetDouble(8) Then
                                ColorIntensity = Math.Abs(MomentI(i, wallNumber) / StiffnessMatrix(i, wallNumber))
                            Else
                                ColorIntensity = Math.Abs(MomentI(i, wallNumber) / ModulusTop(i, wallNumber))
                            End If
                            ' UnitConversions.interpolatedColor turns the utilisation ratio into
                            ' the cell color.
                            fillBrush3.Color = UnitConversions.interpolatedColor(ColorIntensity)
                        Catch ex
                            ' If computing the ratio or its color throws, the cell is painted red
                            ' instead of being skipped.
                            fillBrush3.Color = Color.Red
                        End Try
                        g.FillRectangle(fillBrush3, myLeft, LastY, myWidth, myHeight)

                        ' The bottom of the next cell is this node's Y, so the cells stack without
                        ' gaps.
                        LastY = CurrY
                    Next

                End If

                ' Unit text shown with the curve and labels, built from the project's Packaging
                ' and Panel strings around a decoded separator.
                StrMaxMoment = ProjectInformation.Packaging & TextDecoder.Decode("", 62440) & ProjectInformation.Panel
                ' LocEX and LocEXJ are two-dimensional buffers sized from MomentI's upper bound
                ' along the node dimension. The loop fills only the BinaryResources.GetInt(1)
                ' column for this wall.
                Dim LocEX(MomentI.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1, BinaryResources.GetInt(0) - 1) As Double
                Dim LocEXJ(MomentI.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1, BinaryResources.GetInt(0) - 1) As Double
                For i = BinaryResources.GetInt(1) To MomentI.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    ' The moments are copied with their sign flipped before plotting. This matches
                    ' the envelope drawing, which also places a value at the axis X minus the
                    ' scaled value.
                    LocEX(i, BinaryResources.GetInt(1)) = -MomentI(i, wallNumber)
                    LocEXJ(i, BinaryResources.GetInt(1)) = -MomentJ(i, wallNumber)
                Next

                GraphDrawing2.Draw_NewDoublePointGraph(g,
                                                       BinaryResources.GetInt(1),
                                                       LocEX,
                                                       LocEXJ,
                                                       Elevations,
                                                       ScaleFactor,
                                                       frame,
                                                       UnitConversions.GroundLayers(BinaryResources.GetInt(19)),
                                                       scale,
                                                       XPosition,
                                                       leftPixel,
                                                       topPixel,
                                                       UnitConversions.ShowMeshLines,
                                                       StrMaxMoment,
                                                       UnitConversions.GroundLayers(BinaryResources.GetInt(19)).Priority,
                                                       UnitConversions.GroundLayers(BinaryResources.GetInt(19)).FillBrush,
                                                       BinaryResources.GetInt(1) <> 0,
                                                       Extremes,
                                                       IntDivision,
                                                       objFont)
                NewY = CInt(topPixel + (frame.Ymax - Top) * PixYpground)
                NewX = CInt(leftPixel + (XPosition - frame.Xmin) * PixXpground)
                EndX = CInt(topPixel + (frame.Ymax - Left) * PixYpground)
                CurrentWidth = CInt(WallThk * PixXpground)
                EndX = CInt(Left * PixYpground)
                CurrentWidth = Math.Max(BinaryResources.GetInt(16), CurrentWidth)

                ' Capacity lines of the wall
                If UnitConversions.ForceRecalc Then
                    ' Finds the smallest StiffnessMatrix entry and the smallest ModulusTop entry
                    ' for this wall, along with their node indexes, for labelling. Despite their
                    ' names, MaxMomentI holds the StiffnessMatrix minimum and MaxMomentJ holds the
                    ' ModulusTop minimum.
                    If UnitConversions.ShowMeshLines Then
                        ' Both searches start from the BinaryResources.GetDouble(485) value. If no
                        ' entry is smaller, the index stays at BinaryResources.GetInt(1).
                        MaxMomentI = BinaryResources.GetDouble(485)
                        MaxMomentJ = BinaryResources.GetDouble(485)
                        MaxMomentJ_Index = BinaryResources.GetInt(1)
                        MaxMomentI_Index = BinaryResources.GetInt(1)

                        For i = BinaryResources.GetInt(1) To MomentI.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                            If StiffnessMatrix(i, wallNumber) < MaxMomentI Then
                                MaxMomentI = StiffnessMatrix(i, wallNumber)
                                MaxMomentI_Index = i
                            End If

                            If ModulusTop(i, wallNumber) < MaxMomentJ Then
                                MaxMomentJ = ModulusTop(i, wallNumber)
                                MaxMomentJ_Index = i
                            End If
                        Next
                    End If

                    ' Capacity lines are red: ModulusTop is drawn to the left of the axis and
                    ' StiffnessMatrix to the right.
                    pnMOM.Color = Color.Red
                    CurrX = CInt(leftPixel + (XPosition - frame.Xmin) * PixXpground)
                    ' A custom position in Extremes overrides the computed axis X, so the capacity
                    ' lines follow the same axis as the curves drawn for that custom position.
                    If Extremes.HasCustomPosition Then
                        CurrX = Extremes.CustomPosition.X
                    End If
                    LastX = CurrX
                    LastY = CInt(topPixel + (frame.Ymax - Top) * PixYpground)
                    ' These are the starting points at the first node for the left line (axis
                    ' minus ModulusTop) and the right line (axis plus StiffnessMatrix). Each value
                    ' is divided by S and multiplied by scale, the same way as the plotted
                    ' moments.
                    EndX = CInt(CurrX - ModulusTop(BinaryResources.GetInt(1), wallNumber) / ScaleFactor * scale)
                    NewX = CInt(CurrX + StiffnessMatrix(BinaryResources.GetInt(1), wallNumber) / ScaleFactor * scale)

                    Try
                        ' Each pass draws one segment per side, from the previous node's point to
                        ' this node's point, then carries the end points forward. Any exception
                        ' stops the remaining segments, but the labels are still drawn.
                        For i = BinaryResources.GetInt(1) To MomentI.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)

                            NewY = CInt(topPixel + (frame.Ymax - Elevations(i)) * PixYpground)
                            ' LastX stays fixed at the axis inside the loop, so every offset is
                            ' measured from the axis and not from the previous point. For example,
                            ' ModulusTop 300, S 2 and scale 0.5 put the left point 300 / 2 * 0.5 =
                            ' 75 pixels left of an axis at 90, at X = 15.
                            CurrX = CInt(LastX - ModulusTop(i, wallNumber) / ScaleFactor * scale)
                            RightX = CInt(LastX + StiffnessMatrix(i, wallNumber) / ScaleFactor * scale)
                            g.DrawLine(pnMOM, EndX, LastY, CurrX, NewY)
                            g.DrawLine(pnMOM, NewX, LastY, RightX, NewY)
                            LastY = NewY
                            EndX = CurrX
                            NewX = RightX
                        Next
                    Catch exLines As System.Exception
                    End Try

                    If UnitConversions.ShowMeshLines Then
                        NewX = CInt(leftPixel + (XPosition - frame.Xmin) * PixXpground)
                        If Extremes.HasCustomPosition Then
                            NewX = Extremes.CustomPosition.X
                        End If
                        StrMaxMoment = ProjectInformation.Packaging & TextDecoder.Decode("", 62440) & ProjectInformation.Panel
                        sbM.Color = Color.Red
                        ' A label is drawn only when the found minimum is above the
                        ' BinaryResources.GetDouble(8) threshold. The value shown is divided by S
                        ' and rounded to BinaryResources.GetInt(0) decimals.
                        If MaxMomentI > BinaryResources.GetDouble(8) Then
                            NewY = CInt(topPixel + (frame.Ymax - Elevations(MaxMomentI_Index)) * PixYpground)
                            ' A label at node index 0 is moved down by
                            ' BinaryResources.GetInt(1561) pixels, away from the top edge of the
                            ' wall.
                            If MaxMomentI_Index = 0 Then NewY = NewY + BinaryResources.GetInt(1561)
                            ' Subtracting the negated value places the label at the end of the
                            ' right-hand capacity line, and the text is then shifted right by
                            ' BinaryResources.GetInt(21) pixels.
                            LabelX = CInt(NewX - -MaxMomentI / ScaleFactor * scale)
                            g.DrawString(CStr(Math.Round(MaxMomentI / ScaleFactor, BinaryResources.GetInt(0))) & TextDecoder.Decode("", 60535) & StrMaxMoment, objFont, sbM, LabelX + BinaryResources.GetInt(21), NewY - BinaryResources.GetInt(18))
                        End If

                        If MaxMomentJ > BinaryResources.GetDouble(8) Then
                            NewY = CInt(topPixel + (frame.Ymax - Elevations(MaxMomentJ_Index)) * PixYpground)
                            If MaxMomentJ_Index = 0 Then NewY = NewY + BinaryResources.GetInt(1561)
                            StrMinMoment = CStr(Math.Round(MaxMomentJ / ScaleFactor, BinaryResources.GetInt(0))) & TextDecoder.Decode("", 60535) & StrMaxMoment
                            ' The text is measured, with a layout width from
                            ' BinaryResources.GetInt(45), so that this label can end just left of
                            ' the left-hand line instead of overlapping it.
                            Dim LenLoc As SizeF = g.MeasureString(StrMinMoment, objFont, BinaryResources.GetInt(45))
                            Dim TSize As Size = LenLoc.ToSize()
                            TextWidth = TSize.Width
                            ' The left edge is the axis minus the scaled capacity, minus the text
                            ' width, minus a gap of BinaryResources.GetDouble(60). For example, an
                            ' axis at 90, a scaled capacity of 75 and a 40-pixel text leave the
                            ' text ending that gap short of X = 15.
                            LabelX = CInt(NewX - MaxMomentJ / ScaleFactor * scale - TextWidth - BinaryResources.GetDouble(60))
                            g.DrawString(StrMinMoment, objFont, sbM, LabelX, NewY - BinaryResources.GetInt(18))
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Draws the moment envelope of wallData as two closed outlines hanging from the wall axis,
        ''' one for EnvelopeMinMoment and one for EnvelopeMaxMoment. They are filled or only stroked
        ''' depending on FillEnvelope, and the Span and Depth2 values are then labelled. Any
        ''' exception ends the drawing at that point without a message.
        ''' </summary>
        Public Sub Draw_MomentEnvelope(ByRef g As Graphics, ByVal wallNumber As Integer, ByRef wallData As WallElement, ByVal frame As GraphDrawing2.GraphSettings, ByVal scale As Double, ByVal CommonLeft As Double, ByVal CommonTop As Double, ByVal FillEnvelope As Boolean, ByRef Extremes As GraphDrawing2.GraphSettings, ByRef objFont As Font, ByRef Walls() As WallDesign.Wall, ByRef ProjectInformation As ProjectInfoHelper.ProjectInfo2)
            Dim FR As Integer
            Dim PenMEnvelope As New Pen(Color.DarkGreen)
            Dim pn As New Pen(Color.Black)
            PenMEnvelope.Width = BinaryResources.GetFloat(2)
            Dim FillBrush As New SolidBrush(Color.LightGreen)
            Dim ScaleFactor, WallThk As Double
            Dim LastX As Integer
            Dim NewX As Integer
            Dim LastY As Integer
            Dim NewY As Integer
            Dim IntX As Integer
            ' Color.FromArgb takes alpha first, so the fill color's transparency and RGB channels
            ' come from these BinaryResources values.
            Dim fillBrush1 As New SolidBrush(Color.FromArgb(BinaryResources.GetInt(38), BinaryResources.GetInt(38), BinaryResources.GetInt(444), BinaryResources.GetInt(38)))
            Dim fillBrush2 As New SolidBrush(Color.Black)
            Dim PixXpground As Double = frame.XScale
            Dim PixYpground As Double = frame.YScale
            Dim myWidth As Integer
            Dim GPA As New GraphicsPath()
            Dim GPB As New GraphicsPath()
            Dim myLimit As Integer
            Dim StrMoment As String
            Dim LenLoc As SizeF

            Try

                ' The highest node index of wallData.MomentI bounds both outline loops. The
                ' envelope arrays and Elevations are read at the same indexes.
                myLimit = wallData.MomentI.GetUpperBound(BinaryResources.GetInt(1))
                ScaleFactor = Walls(wallData.WallProperty(wallNumber)).S
                WallThk = Walls(wallData.WallProperty(wallNumber)).Width
                ' IntL is the pixel Y of the wall top and is where the first outline starts.
                Dim IntL As Integer = CInt(CommonTop + (frame.Ymax - wallData.Top) * PixYpground)
                ' The outline axis is the wall's X position mapped through the frame, or the
                ' custom X from Extremes when one is set.
                If Not Extremes.HasCustomPosition Then
                    IntX = CInt(CommonLeft + (wallData.XPosition - frame.Xmin) * PixXpground)
                Else
                    IntX = Extremes.CustomPosition.X
                End If
                Dim IntTP As Integer = CInt(CommonTop + (frame.Ymax - wallData.Left) * PixYpground)
                myWidth = CInt(WallThk * PixXpground)
                Dim IntTPP As Integer = CInt(wallData.Left * PixYpground)
                myWidth = Math.Max(BinaryResources.GetInt(16), myWidth)

                LastX = IntX
                LastY = IntL
                ' Builds the first outline node by node. Each point lies at the axis minus the
                ' scaled minimum-envelope value, at that node's elevation.
                For FR = BinaryResources.GetInt(1) To myLimit Step BinaryResources.GetInt(0)
                    NewY = CInt(CommonTop + (frame.Ymax - wallData.Elevations(FR)) * PixYpground)
                    ' Example: EnvelopeMinMoment -200, S 2 and scale 0.5 give IntX + 50, so
                    ' negative values plot to the right of the axis.
                    NewX = CInt(IntX - wallData.EnvelopeMinMoment(FR) / ScaleFactor * scale)
                    Call GPA.AddLine(LastX, LastY, NewX, NewY)
                    LastX = NewX
                    LastY = NewY
                Next
                ' A horizontal segment runs back to the axis at the last node's height, and
                ' CloseFigure joins that point to the starting point at the top. Together they
                ' close the region between the curve and the axis so that it can be filled.
                Call GPA.AddLine(LastX, LastY, IntX, LastY)
                Call GPA.CloseFigure()

                Dim TPP As Integer = CInt(CommonTop + (frame.Ymax - wallData.Top) * PixYpground)
                Dim TA As Integer = CInt(CommonTop + (frame.Ymax - wallData.Left) * PixYpground)
                myWidth = CInt(WallThk * PixXpground)
                Dim CT As Integer = CInt(wallData.Left * PixYpground)
                myWidth = Math.Max(BinaryResources.GetInt(16), myWidth)

                ' The second outline starts from the same top point, because TPP is computed the
                ' same way as IntL.
                LastX = IntX
                LastY = TPP
                For FR = BinaryResources.GetInt(1) To myLimit Step BinaryResources.GetInt(0)
                    NewY = CInt(CommonTop + (frame.Ymax - wallData.Elevations(FR)) * PixYpground)
                    NewX = CInt(IntX - wallData.EnvelopeMaxMoment(FR) / ScaleFactor * scale)
                    Call GPB.AddLine(LastX, LastY, NewX, NewY)
                    LastX = NewX
                    LastY = NewY
                Next
                Call GPB.AddLine(LastX, LastY, IntX, LastY)
                Call GPB.CloseFigure()

                If FillEnvelope Then
                    ' Both outlines are filled with the same brush, so where they overlap the
                    ' blended color reflects the brush's alpha.
                    Call g.FillPath(fillBrush1, GPA)
                    Call g.FillPath(fillBrush1, GPB)
                Else
                    Call g.DrawPath(PenMEnvelope, GPA)
                    Call g.DrawPath(PenMEnvelope, GPB)
                End If

                ' Span is labelled after dividing by S and rounding to BinaryResources.GetInt(3)
                ' decimals, followed by the unit text built from ProjectInformation.
                StrMoment = CStr(Math.Round(wallData.Span / ScaleFactor, BinaryResources.GetInt(3)))
                StrMoment = StrMoment & ProjectInformation.Packaging & TextDecoder.Decode("", 60711) & ProjectInformation.Panel
                Try
                    ' If measuring fails, the error is shown in a message box and LenLoc keeps its
                    ' default size. The label is then placed as if its text had zero width.
                    LenLoc = g.MeasureString(StrMoment, objFont)
                Catch ex As System.Exception
                    MsgBox(ex.ToString(), CType(BinaryResources.GetInt(1), MsgBoxStyle))
                End Try
                ' The Span label sits at the elevation of the node given by
                ' wallData.MaxMomentIndex.
                NewY = CInt(CommonTop + (frame.Ymax - wallData.Elevations(wallData.MaxMomentIndex)) * PixYpground)
                ' Subtracting the measured width right-aligns the text so that it ends at the
                ' scaled Span offset from the axis.
                NewX = CInt(IntX + wallData.Span / ScaleFactor * scale - LenLoc.Width)
                g.DrawString(StrMoment, objFont, fillBrush2, NewX, NewY)

                StrMoment = CStr(Math.Round(wallData.Depth2 / ScaleFactor, BinaryResources.GetInt(3)))
                StrMoment = StrMoment & ProjectInformation.Packaging & TextDecoder.Decode("", 60711) & ProjectInformation.Panel
                ' The Depth2 label sits at the elevation of node wallData.StageCount, which must
                ' be a valid index into Elevations.
                NewY = CInt(CommonTop + (frame.Ymax - wallData.Elevations(wallData.StageCount)) * PixYpground)
                ' This label starts to the right of the scaled Depth2 offset, after a gap of
                ' BinaryResources.GetDouble(60).
                NewX = CInt(IntX + wallData.Depth2 / ScaleFactor * scale + BinaryResources.GetDouble(60))
                g.DrawString(StrMoment, objFont, fillBrush2, NewX, NewY)

            Catch ex As System.Exception
            End Try
        End Sub

        ''' <summary>
        ''' Plots wallData's Eccentricities and then its GlobalMinMoment as two single-curve graphs
        ''' on the same frame and axis. While doing so, it overrides the ShowSymbols flag of the
        ''' ground layer selected by BinaryResources.GetInt(19).
        ''' </summary>
        Public Sub Draw_MomentEnvelopeGlobal(ByRef g As Graphics, ByVal wallNumber As Integer, ByRef wallData As WallElement, ByVal frame As GraphDrawing2.GraphSettings, ByVal scale As Double, ByVal CommonLeft As Double, ByVal CommonTop As Double, ByVal FillEnvelope As Boolean, ByRef Extremes As GraphDrawing2.GraphSettings, ByRef objFont As Font, ByRef Walls() As WallDesign.Wall, ByRef ProjectInformation As ProjectInfoHelper.ProjectInfo2)
            Dim m As Integer
            Dim StrMaxMoment As String
            Dim IntDivision As Integer = BinaryResources.GetInt(0)
            Dim myIt As Boolean
            Try
                Dim ScaleFactor As Double = Walls(wallData.WallProperty(wallNumber)).S
                ' The layer's ShowSymbols value is saved before it is overridden so that it can be
                ' put back at the end.
                myIt = UnitConversions.GroundLayers(BinaryResources.GetInt(19)).ShowSymbols
                UnitConversions.GroundLayers(BinaryResources.GetInt(19)).ShowSymbols = BinaryResources.GetInt(1) <> 0
                StrMaxMoment = ProjectInformation.Packaging & TextDecoder.Decode("", 57369) & ProjectInformation.Panel
                ' LocEX is sized from the upper bound of Eccentricities, and the loops write only
                ' its BinaryResources.GetInt(1) column.
                Dim LocEX(wallData.Eccentricities.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1, BinaryResources.GetInt(0) - 1) As Double

                For m = BinaryResources.GetInt(1) To wallData.MomentI.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    ' Values are stored with their sign flipped, as in Draw_Moment, before they
                    ' are handed to the graph routine.
                    LocEX(m, BinaryResources.GetInt(1)) = -wallData.Eccentricities(m)
                Next
                ' Both calls pass the same label, frame, scale and axis position, so the two
                ' curves overlay each other on one horizontal scale.
                Call GraphDrawing2.Draw_NewSinglePointGraph(g,
                                                            BinaryResources.GetInt(1),
                                                            LocEX,
                                                            wallData.Elevations,
                                                            ScaleFactor,
                                                            frame,
                                                            UnitConversions.GroundLayers(BinaryResources.GetInt(19)),
                                                            scale,
                                                            wallData.XPosition,
                                                            CommonLeft,
                                                            CommonTop,
                                                            BinaryResources.GetInt(0) <> 0,
                                                            StrMaxMoment,
                                                            BinaryResources.GetInt(0),
                                                            UnitConversions.GroundLayers(BinaryResources.GetInt(19)).FillBrush,
                                                            BinaryResources.GetInt(1) <> 0,
                                                            Extremes,
                                                            IntDivision,
                                                            objFont)
                ' The same buffer is refilled with the negated GlobalMinMoment values, and the
                ' second graph is drawn from it.
                For m = BinaryResources.GetInt(1) To wallData.GlobalMinMoment.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    LocEX(m, BinaryResources.GetInt(1)) = -wallData.GlobalMinMoment(m)
                Next
                Call GraphDrawing2.Draw_NewSinglePointGraph(g,
                                                            BinaryResources.GetInt(1),
                                                            LocEX,
                                                            wallData.Elevations,
                                                            ScaleFactor,
                                                            frame,
                                                            UnitConversions.GroundLayers(BinaryResources.GetInt(19)),
                                                            scale,
                                                            wallData.XPosition,
                                                            CommonLeft,
                                                            CommonTop,
                                                            BinaryResources.GetInt(0) <> 0,
                                                            StrMaxMoment,
                                                            BinaryResources.GetInt(0),
                                                            UnitConversions.GroundLayers(BinaryResources.GetInt(19)).FillBrush,
                                                            BinaryResources.GetInt(1) <> 0,
                                                            Extremes,
                                                            IntDivision,
                                                            objFont)

            Catch ex As System.Exception
            End Try
            ' This restore sits after the Try block, so it runs even when drawing throws and the
            ' shared layer keeps its original flag.
            UnitConversions.GroundLayers(BinaryResources.GetInt(19)).ShowSymbols = myIt
        End Sub

        ''' <summary>
        ''' Draws the ShearI and ShearJ results of one wall through the double-point graph. When
        ''' UnitConversions.UseLiveUpdate is set, it also draws dark-red capacity lines, with
        ''' ElasticModulusMajor on the left of the axis and Compliance on the right, and labels
        ''' their governing nodes when mesh lines are shown.
        ''' </summary>
        Public Sub Draw_Shear(ByRef g As Graphics,
                              ByVal wallNumber As Integer,
                              ByVal frame As GraphDrawing2.GraphSettings,
                              ByVal scale As Double,
                              ByVal leftPixel As Double,
                              ByVal topPixel As Double,
                              ByRef Extremes As GraphDrawing2.GraphSettings,
                              ByRef objFont As Font, ByRef FoundationShear As StageListHelpers.StageSettings, ByRef Strata As SummaryTableBuilder.DesignSection, ByRef Walls() As WallDesign.Wall)
            Dim FR As Integer, NodelNumber As Integer
            Dim pn As New Pen(Color.DarkBlue)
            pn.Width = BinaryResources.GetFloat(2)
            Dim Epsilon As Single
            Dim BaseX, EndX, RightX, LastY, NewY, NewX, LabelX, CurrX As Integer
            Dim sbC As New SolidBrush(Color.Black)
            Dim fillBrush2 As New SolidBrush(Color.Black)
            Dim PixXpground As Double
            Dim PixYpground As Double
            PixXpground = frame.XScale
            PixYpground = frame.YScale
            Dim FHI As Integer
            Dim FHJ As Integer
            Dim MaxShearI As Double, MaxShearJ As Double
            Dim StrMaxShear As String, StrMinShear As String
            Dim IntDivision As Integer = BinaryResources.GetInt(0)
            Dim ScaleFactor As Double = Walls(WallProperty(wallNumber)).S
            ' NodelNumber is the highest node index of ShearI and bounds every node loop in this
            ' method.
            NodelNumber = ShearI.GetUpperBound(BinaryResources.GetInt(1))
            ' The unit text for the shear plot comes from Strata's project information, not from a
            ' ProjectInfo argument as in the moment methods.
            StrMaxShear = Strata.ProjectInfo.Material & TextDecoder.Decode("", 60715) & Strata.ProjectInfo.Panel
            Dim IsFoundationShearChecked = Strata.UseSprings

            ' Unlike the moment plot, the shear arrays are passed as they are, without negation,
            ' with wallNumber selecting the column. The ground layer chosen by
            ' BinaryResources.GetInt(20) supplies the style.
            Call GraphDrawing2.Draw_NewDoublePointGraph(g,
                                                        wallNumber,
                                                        ShearI,
                                                        ShearJ,
                                                        Elevations,
                                                        ScaleFactor,
                                                        frame,
                                                        UnitConversions.GroundLayers(BinaryResources.GetInt(20)),
                                                        scale,
                                                        XPosition,
                                                        leftPixel,
                                                        topPixel,
                                                        UnitConversions.ShowMeshLines,
                                                        StrMaxShear,
                                                        UnitConversions.GroundLayers(BinaryResources.GetInt(20)).Priority,
                                                        UnitConversions.GroundLayers(BinaryResources.GetInt(20)).FillBrush,
                                                        BinaryResources.GetInt(1) <> 0,
                                                        Extremes,
                                                        IntDivision,
                                                        objFont)

            ' Capacity lines of the wall
            If UnitConversions.UseLiveUpdate Then
                ' Finds the smallest Compliance entry and the smallest ElasticModulusMajor entry,
                ' starting from the BinaryResources.GetDouble(485) value.
                If UnitConversions.ShowMeshLines Then
                    MaxShearI = BinaryResources.GetDouble(485)
                    MaxShearJ = BinaryResources.GetDouble(485)
                    FHI = BinaryResources.GetInt(1)
                    FHJ = BinaryResources.GetInt(1)
                    For FR = BinaryResources.GetInt(1) To NodelNumber Step BinaryResources.GetInt(0)

                        ' The pairing is crossed: MaxShearI and FHJ track Compliance, and
                        ' MaxShearJ and FHI track ElasticModulusMajor. The labels below read them
                        ' in the same pairing.
                        If Compliance(FR, wallNumber) < MaxShearI Then
                            MaxShearI = Compliance(FR, wallNumber)
                            FHJ = FR
                        End If

                        If ElasticModulusMajor(FR, wallNumber) < MaxShearJ Then
                            MaxShearJ = ElasticModulusMajor(FR, wallNumber)
                            FHI = FR
                        End If

                    Next
                End If

                pn.Color = Color.DarkRed
                CurrX = CInt(leftPixel + (XPosition - frame.Xmin) * PixXpground)
                If Extremes.HasCustomPosition Then CurrX = Extremes.CustomPosition.X
                BaseX = CurrX
                LastY = CInt(topPixel + (frame.Ymax - Top) * PixYpground)
                ' These are the first-node points of the two capacity lines: the axis minus the
                ' scaled ElasticModulusMajor, and the axis plus the scaled Compliance.
                EndX = CInt(CurrX - ElasticModulusMajor(BinaryResources.GetInt(1), wallNumber) / ScaleFactor * scale)
                NewX = CInt(CurrX + Compliance(BinaryResources.GetInt(1), wallNumber) / ScaleFactor * scale)

                Try

                    ' Each pass draws one segment per side, measured from the fixed BaseX, from
                    ' the previous node to this one. An exception stops the remaining segments
                    ' silently.
                    For FR = BinaryResources.GetInt(1) To NodelNumber Step BinaryResources.GetInt(0)

                        NewY = CInt(topPixel + (frame.Ymax - Elevations(FR)) * PixYpground)
                        CurrX = CInt(BaseX - ElasticModulusMajor(FR, wallNumber) / ScaleFactor * scale)
                        RightX = CInt(BaseX + Compliance(FR, wallNumber) / ScaleFactor * scale)

                        g.DrawLine(pn, EndX, LastY, CurrX, NewY)
                        g.DrawLine(pn, NewX, LastY, RightX, NewY)
                        LastY = NewY
                        EndX = CurrX
                        NewX = RightX

                    Next
                Catch ex As Exception
                End Try

                If UnitConversions.ShowMeshLines Then

                    NewX = CInt(leftPixel + (XPosition - frame.Xmin) * PixXpground)
                    If Extremes.HasCustomPosition Then NewX = Extremes.CustomPosition.X

                    StrMaxShear = Strata.ProjectInfo.Material & TextDecoder.Decode("", 60715) & Strata.ProjectInfo.Panel

                    sbC.Color = Color.Red

                    ' The Compliance label is drawn only when its minimum exceeds the
                    ' BinaryResources.GetDouble(8) threshold. It is placed at node FHJ, right of
                    ' the right-hand line plus BinaryResources.GetInt(16) pixels.
                    If MaxShearI > BinaryResources.GetDouble(8) Then

                        NewY = CInt(topPixel + (frame.Ymax - Elevations(FHJ)) * PixYpground)
                        ' At node index 0 the label is moved down by BinaryResources.GetInt(18)
                        ' pixels, which cancels the upward offset applied when it is drawn.
                        If FHJ = 0 Then NewY = NewY + BinaryResources.GetInt(18)
                        LabelX = CInt(NewX - -MaxShearI / ScaleFactor * scale)
                        g.DrawString(CStr(Math.Round(MaxShearI / ScaleFactor, BinaryResources.GetInt(0))) & TextDecoder.Decode("", 60958) & StrMaxShear, objFont, sbC, LabelX + BinaryResources.GetInt(16), NewY - BinaryResources.GetInt(18))

                    End If

                    If MaxShearJ > BinaryResources.GetDouble(8) Then

                        ' The ElasticModulusMajor label goes at node FHI and is right-aligned
                        ' against the left-hand line, using the measured text width and a gap of
                        ' BinaryResources.GetDouble(60).
                        NewY = CInt(topPixel + (frame.Ymax - Elevations(FHI)) * PixYpground)
                        If FHI = 0 Then NewY = NewY + BinaryResources.GetInt(18)
                        StrMinShear = CStr(Math.Round(MaxShearJ / ScaleFactor, BinaryResources.GetInt(0))) & TextDecoder.Decode("", 60958) & StrMaxShear
                        Dim LenLoc As SizeF = g.MeasureString(StrMinShear, objFont, BinaryResources.GetInt(45))
                        Dim TSize As Size = LenLoc.ToSize()
                        Epsilon = TSize.Width
                        LabelX = CInt(NewX - MaxShearJ / ScaleFactor * scale - Epsilon - BinaryResources.GetDouble(60))
                        g.DrawString(StrMinShear, objFont, sbC, LabelX, NewY - BinaryResources.GetInt(18))

                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Draws the maximum and minimum shear envelopes of wallData as two single-curve graphs.
        ''' Each node contributes two consecutive points at the same elevation, so the curve can
        ''' step at a node. The ShowSymbols flag of the BinaryResources.GetInt(20) ground layer is
        ''' overridden during the call and then restored.
        ''' </summary>
        Public Sub Draw_ShearEnvelope(ByRef g As Graphics, ByRef wallData As WallElement, ByVal frame As GraphDrawing2.GraphSettings, ByVal scale As Double, ByVal CommonLeft As Double, ByVal CommonTop As Double, ByRef Extremes As GraphDrawing2.GraphSettings, ByRef objFont As Font, ByRef FillEnvelope As Boolean, ByRef FoundationShear As StageListHelpers.StageSettings, ByRef Walls() As WallDesign.Wall, ByRef wallNumber As Integer, ByRef Strata As SummaryTableBuilder.DesignSection)
            Dim PenSEnvelope As New Pen(Color.DarkBlue)
            PenSEnvelope.Width = BinaryResources.GetFloat(2)
            Dim fillBrush1 As New SolidBrush(Color.Black)
            Dim fillBrush2 As New SolidBrush(Color.Black)
            Dim m As Integer
            Dim Index As Integer
            Dim StrMaxShear As String
            Dim IsFoundationShearChecked As Boolean
            Dim IntDivision As Integer = BinaryResources.GetInt(0)

            Try
                Dim ScaleFactor As Double = Walls(wallData.WallProperty(wallNumber)).S
                ' Despite its name, IsFoundationShearChecked holds the layer's previous
                ' ShowSymbols value, and it is written back after the Try block.
                IsFoundationShearChecked = UnitConversions.GroundLayers(BinaryResources.GetInt(20)).ShowSymbols
                UnitConversions.GroundLayers(BinaryResources.GetInt(20)).ShowSymbols = BinaryResources.GetInt(1) <> 0
                ' SizeVector scales the node count by the BinaryResources.GetInt(3) stride, so
                ' that every node owns a block of slots in LocEX and LocEL.
                Dim SizeVector As Integer = wallData.ShearI.GetUpperBound(BinaryResources.GetInt(1)) * BinaryResources.GetInt(3) + BinaryResources.GetInt(0)
                Dim LocEX(SizeVector + BinaryResources.GetInt(0) - 1, BinaryResources.GetInt(0) - 1) As Double
                Dim LocEL(SizeVector + BinaryResources.GetInt(0) - 1) As Double
                StrMaxShear = Strata.ProjectInfo.Material & TextDecoder.Decode("", 63563) & Strata.ProjectInfo.Panel

                Dim IsFoundationShearChecked2 As Boolean
                For m = BinaryResources.GetInt(1) To wallData.EnvelopeMaxShearJ.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    ' Index is the first slot of node m's block. The first pass stores
                    ' Curvatures(m) there and EnvelopeMaxShearJ(m) in the slot right after it.
                    Index = m * BinaryResources.GetInt(3)
                    LocEX(Index, BinaryResources.GetInt(1)) = wallData.Curvatures(m)
                    LocEX(Index + BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = wallData.EnvelopeMaxShearJ(m)
                    ' Both slots of the node get the same elevation, so the graph draws a
                    ' horizontal jump between the two values at that height.
                    LocEL(Index) = wallData.Elevations(m)
                    LocEL(Index + BinaryResources.GetInt(0)) = wallData.Elevations(m)
                Next

                ' This flag, passed last to the graph routine, takes the BinaryResources.GetInt(1)
                ' form by default and switches to the BinaryResources.GetInt(0) form when
                ' Strata.UseSprings is set.
                IsFoundationShearChecked2 = BinaryResources.GetInt(1) <> 0
                If Strata.UseSprings Then
                    IsFoundationShearChecked2 = BinaryResources.GetInt(0) <> 0
                End If

                ' The graph routine also receives ElasticModulusMajor and Compliance, the arrays
                ' Draw_Shear uses for its capacity lines, together with the FillEnvelope choice.
                Call GraphDrawing2.Draw_NewSinglePointGraph(g,
                                                            BinaryResources.GetInt(1),
                                                            LocEX,
                                                            LocEL,
                                                            ScaleFactor,
                                                            frame,
                                                            UnitConversions.GroundLayers(BinaryResources.GetInt(20)),
                                                            scale,
                                                            wallData.XPosition,
                                                            CommonLeft,
                                                            CommonTop,
                                                            FillEnvelope,
                                                            StrMaxShear,
                                                            BinaryResources.GetInt(0),
                                                            UnitConversions.GroundLayers(BinaryResources.GetInt(20)).FillBrush,
                                                            BinaryResources.GetInt(1) <> 0,
                                                            Extremes,
                                                            IntDivision,
                                                            wallData.ElasticModulusMajor,
                                                            wallData.Compliance,
                                                            objFont,
                                                            IsFoundationShearChecked2)

                ' The second pass reuses the same slots and elevations, storing EnvelopeMinShearI
                ' and EnvelopeMinShearJ in place of the maximum-envelope values.
                For m = BinaryResources.GetInt(1) To wallData.EnvelopeMaxShearJ.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    Index = m * BinaryResources.GetInt(3)
                    LocEX(Index, BinaryResources.GetInt(1)) = wallData.EnvelopeMinShearI(m)
                    LocEX(Index + BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = wallData.EnvelopeMinShearJ(m)
                Next

                Call GraphDrawing2.Draw_NewSinglePointGraph(g,
                                                            BinaryResources.GetInt(1),
                                                            LocEX,
                                                            LocEL,
                                                            ScaleFactor,
                                                            frame,
                                                            UnitConversions.GroundLayers(BinaryResources.GetInt(20)),
                                                            scale,
                                                            wallData.XPosition,
                                                            CommonLeft,
                                                            CommonTop,
                                                            FillEnvelope,
                                                            StrMaxShear,
                                                            BinaryResources.GetInt(0),
                                                            UnitConversions.GroundLayers(BinaryResources.GetInt(20)).FillBrush,
                                                            BinaryResources.GetInt(1) <> 0,
                                                            Extremes,
                                                            IntDivision,
                                                            wallData.ElasticModulusMajor,
                                                            wallData.Compliance,
                                                            objFont,
                                                            IsFoundationShearChecked2)

            Catch ex As Exception
            End Try
            ' The restore runs after the Try block, so the shared layer regains its original
            ' ShowSymbols value even when drawing throws.
            UnitConversions.GroundLayers(BinaryResources.GetInt(20)).ShowSymbols = IsFoundationShearChecked
        End Sub

    End Class

End Module
