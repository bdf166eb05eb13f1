''' <summary>
''' Draws a nail, its bearing plate and its load results onto a GDI+ Graphics surface, and builds
''' the per-node and per-stage arrays that the nail analysis fills. Draw, DrawResult and
''' DrawDistribution each turn model coordinates into pixels by taking the offset from an axis
''' limit, multiplying by the axis scale, and adding the xPos/yPos origin. SetNailElements has to
''' run first. It sizes LoadVector and NodeYs, which DrawDistribution and
''' SetNailSkinFrictionsAtEachNode loop over, and it re-dimensions the node and stage arrays that
''' those routines index by phaseCount or strandnum. SetNailSkinFrictionsAtEachNode takes the bond
''' stress at each node from the soil found there and sums it along the nail to get the geotechnical
''' allowable and ultimate pull-out. Colours and labels depend on IsActive for the stage and on the
''' IsMetric, IsSolving and ShowMeshLines flags of UnitConversions.
''' </summary>
Module SlopeStability2

    Partial Public Class SoilNail

        ''' <summary>
        ''' Draws the nail in layers, each over the last. First the bonded segment from the tip to
        ''' the bond start, drawn twice when active: a wide black outline, then a narrower stroke
        ''' inside it. Next the strand over its whole length, from tip to head. Then the plate,
        ''' centred on PlateLocation, and a line joining the plate to the head.
        ''' ODSLayers(PlateIndex) gives the plate's width and thickness, so PlateIndex must be a
        ''' valid index into that list.
        ''' </summary>
        Public Sub Draw(ByRef graphObj As Graphics, ByVal dfix As Calculations.Tieback, ByVal phaseCount As Integer, ByVal xPos As Integer, ByVal yPos As Integer, ByRef xl As GraphDrawing2.GraphSettings, ByVal projInfo As ProjectInfoHelper.ProjectInfo2, ByRef hatch As Boolean, ByRef hatchAlpha As Integer, ByRef useSpectralColormap As Boolean, ByRef StressDrawResult As Integer, ByRef CustomFont As Font, ByRef ODSLayers As List(Of BearingPlate))

            Dim nailHeadX As Integer
            Dim bondStartX As Integer
            Dim nailHeadY As Integer
            Dim bondStartY As Integer
            Dim tipX As Integer
            Dim tipY As Integer
            Dim plateX1 As Integer
            Dim plateY1 As Integer
            Dim plateX2 As Integer
            Dim plateY2 As Integer

            Dim linePen As New System.Drawing.Pen(System.Drawing.Color.DimGray)

            Dim penX As Single
            Dim PenT As Single
            Dim BrushBlack As New System.Drawing.SolidBrush(System.Drawing.Color.Black)

            Dim xscale As Double = xl.XScale
            Dim yscale As Double = xl.YScale

            ' Reversing an axis flips its sign and measures from the opposite limit. The same
            ' mapping formula then serves both cases. With Xdir negative and Xmin taken from
            ' xl.Xmax, a point at Xmax maps exactly to xPos. Reversal of the vertical axis is
            ' controlled by DrawCurve.
            Dim Xdir, Ydir As Integer, Xmin As Double, Ymin As Double
            If xl.ReverseXAxis = False Then
                Xdir = (BinaryResources.GetInt(0))
                Xmin = xl.Xmin
            Else
                Xdir = -1
                Xmin = xl.Xmax
            End If
            If xl.DrawCurve = False Then
                Ydir = (BinaryResources.GetInt(0))
                Ymin = xl.Ymin
            Else
                Ydir = -1
                Ymin = xl.Ymax
            End If

            ' Example for the pixel mapping, with an axis sign s: xPos 50, Xmin 0, xscale 10 and
            ' AnchorX 3 give 50 + 30·s.
            nailHeadX = CInt(xPos + (AnchorX - Xmin) * Xdir * xscale)
            nailHeadY = CInt(yPos + (AnchorZ - Ymin) * Ydir * yscale)
            ' The bond start lies Lfree back from the head along the nail direction. Angle is
            ' multiplied by the ratio of two resource constants before every Cos and Sin call in
            ' this file.
            bondStartX = CInt(xPos + (AnchorX - Lfree * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - Xmin) * Xdir * xscale)
            bondStartY = CInt(yPos + (AnchorZ - Lfree * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - Ymin) * Ydir * yscale)
            tipX = CInt(xPos + (EndX - Xmin) * Xdir * xscale)
            tipY = CInt(yPos + (EndZ - Ymin) * Ydir * yscale)

            linePen.Color = System.Drawing.Color.DimGray
            linePen.DashStyle = BinaryResources.GetInt(0)
            linePen.Width = BinaryResources.GetFloat(1)
            ' An active nail's bonded segment is first stroked in black. Its width is at least
            ' dfix.Dfix × Span turned into pixels, so the outline grows with that size at larger
            ' zoom.
            If IsActive(phaseCount) Then

                linePen.DashStyle = BinaryResources.GetInt(1)
                linePen.Color = System.Drawing.Color.Black
                linePen.Width = BinaryResources.GetFloat(1)
                linePen.Width = Math.Max(linePen.Width, dfix.Dfix * projInfo.Span * xscale)
                If hatch = True Then
                    linePen.Color = System.Drawing.Color.FromArgb(hatchAlpha, linePen.Color.R, linePen.Color.G, linePen.Color.B)
                End If
                graphObj.DrawLine(linePen, tipX, tipY, bondStartX, bondStartY)

                ' The pen now takes FixColor and is narrowed by a constant, with a floor at
                ' another constant. The next stroke over the same segment therefore sits inside
                ' the black outline.
                linePen.Color = dfix.FixColor

                linePen.Width = Math.Max(linePen.Width - BinaryResources.GetFloat(2), BinaryResources.GetFloat(0))

            End If

            ' Only the alpha channel is replaced, so the hue of the active or inactive colour is
            ' kept while the nail fades.
            If hatch = True Then
                linePen.Color = System.Drawing.Color.FromArgb(hatchAlpha, linePen.Color.R, linePen.Color.G, linePen.Color.B)
            End If

            ' draw nail
            Try
                ' Any exception from the colour lookup is swallowed. The bonded segment is then
                ' still drawn, in the pen's previous colour. An inactive nail keeps the dim gray
                ' dashed pen set before the active branch.
                If useSpectralColormap = True And IsActive(phaseCount) = True Then
                    linePen.Color = SupportStressColor(phaseCount, BinaryResources.GetInt(3), StressDrawResult)
                End If
            Catch ex As Exception

            End Try
            graphObj.DrawLine(linePen, tipX, tipY, bondStartX, bondStartY)

            ' The strand is drawn over the full length, tip to head, at a fixed resource width. It
            ' is dim gray when inactive and StrandColor when active, so it overlays the bonded
            ' strokes.
            linePen.Width = BinaryResources.GetFloat(2)
            linePen.Color = System.Drawing.Color.DimGray

            If IsActive(phaseCount) = True Then
                linePen.Color = dfix.StrandColor
            End If
            If hatch = True Then
                linePen.Color = System.Drawing.Color.FromArgb(hatchAlpha, linePen.Color.R, linePen.Color.G, linePen.Color.B)
            End If

            graphObj.DrawLine(linePen, tipX, tipY, nailHeadX, nailHeadY)

            Dim BPhi, AdjustX, AdjustY As Double

            ' BPhi is the layer width × Span, laid off on both sides of PlateLocation along
            ' AnglePlate, so the plate is 2·BPhi long. Example: BPhi 0.5 with a horizontal
            ' AnglePlate puts the ends 1.0 model units apart, at PlateLocation.X ± 0.5.
            BPhi = ODSLayers(PlateIndex).Width * projInfo.Span
            AdjustX = BPhi * Math.Cos(AnglePlate * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            AdjustY = BPhi * Math.Sin(AnglePlate * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

            plateX1 = CInt(xPos + (PlateLocation.X + AdjustX - Xmin) * Xdir * xscale)
            plateX2 = CInt(xPos + (PlateLocation.X - AdjustX - Xmin) * Xdir * xscale)
            plateY1 = CInt(yPos + (PlateLocation.Y + AdjustY - Ymin) * Ydir * yscale)
            plateY2 = CInt(yPos + (PlateLocation.Y - AdjustY - Ymin) * Ydir * yscale)

            ' Plate thickness is turned into pixels with the x scale. A resource minimum keeps
            ' thin plates visible.
            linePen.Width = System.Math.Max(BinaryResources.GetDouble(11), ODSLayers(PlateIndex).Thickness * projInfo.Span * xscale)
            linePen.Color = System.Drawing.Color.DarkGreen
            If IsActive(phaseCount) = False Then
                linePen.Color = System.Drawing.Color.LightGray
            End If

            If (IsActive(phaseCount) And useSpectralColormap = True) Then
                linePen.Color = SupportStressColor(phaseCount, BinaryResources.GetInt(0), StressDrawResult)
            End If
            ' When active with the colormap, each later assignment overrides the one before. The
            ' per-stage maximum of connection load and plate length gives the colour. IsMetric
            ' replaces it with the stored maxima, and IsSolving with the global maxima, so
            ' IsSolving wins when both flags are set.
            If (IsActive(phaseCount) And useSpectralColormap = True) Then
                linePen.Color = UnitConversions.interpolatedColor(Math.Max(ConnectionLoads(phaseCount), PlateLengths(phaseCount)))
                If UnitConversions.IsMetric = True Then
                    linePen.Color = UnitConversions.interpolatedColor(Math.Max(MaxConnectionLoad, MaxPullOutLoad))
                End If
                If UnitConversions.IsSolving = True Then
                    linePen.Color = UnitConversions.interpolatedColor(Math.Max(GlobalMaxConnectionLoad, GlobalMaxPullOutLoad))
                End If
            End If

            graphObj.DrawLine(linePen, plateX1, plateY1, plateX2, plateY2)

            ' plateX1/plateY1 are reused as the plate centre, so the connector runs from the
            ' middle of the plate to the nail head.
            plateX1 = CInt(xPos + (PlateLocation.X - Xmin) * Xdir * xscale)
            plateY1 = CInt(yPos + (PlateLocation.Y - Ymin) * Ydir * yscale)
            graphObj.DrawLine(linePen, plateX1, plateY1, nailHeadX, nailHeadY)

            Dim tempString, tempString2 As String
            Dim mCsx As Double

            ' Labels appear only for an active stage with the colormap and ShowMeshLines all on.
            ' Each value follows the same precedence as the plate colour (stage value, then
            ' IsMetric maximum, then IsSolving global value) and is rounded to a resource digit
            ' count.
            If IsActive(phaseCount) = True And useSpectralColormap = True And UnitConversions.ShowMeshLines = True Then

                tempString = CStr(Math.Round(BendingStress(phaseCount), BinaryResources.GetInt(2)))
                If UnitConversions.IsMetric = True Then
                    tempString = CStr(Math.Round(BendingStressMax, BinaryResources.GetInt(2)))
                End If
                If UnitConversions.IsSolving = True Then
                    tempString = CStr(Math.Round(AnchorCapacity2, BinaryResources.GetInt(2)))
                End If

                tempString = TextDecoder.Decode("", 61014) & tempString
                tempString2 = CStr(Math.Round(ShearStress(phaseCount), BinaryResources.GetInt(2)))
                If UnitConversions.IsMetric = True Then
                    tempString2 = CStr(Math.Round(AreaFactor, BinaryResources.GetInt(2)))
                End If
                If UnitConversions.IsSolving = True Then
                    tempString2 = CStr(Math.Round(GlobalMaxTensionRatio, BinaryResources.GetInt(2)))
                End If

                tempString2 = TextDecoder.Decode("", 61258) & tempString2
                tempString = tempString & TextDecoder.Decode("", 62561) & tempString2

                ' Cos divided by its own absolute value is the sign of the nail's horizontal
                ' direction, +1 or −1. That sign is then raised to a resource floor before it
                ' shifts the first label sideways.
                mCsx = Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Abs(Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
                If mCsx < BinaryResources.GetDouble(8) Then
                    mCsx = BinaryResources.GetDouble(8)
                End If
                ' The first label is moved from the tip by its own measured width × mCsx. It is
                ' raised by a resource multiple of its measured height, so it clears the nail
                ' line.
                penX = CSng(tipX + graphObj.MeasureString(tempString, CustomFont, BinaryResources.GetInt(41)).ToSize().Width * mCsx)

                PenT = CSng(tipY - BinaryResources.GetDouble(17) * graphObj.MeasureString(tempString, CustomFont, BinaryResources.GetInt(41)).ToSize().Height)

                graphObj.DrawString(tempString, CustomFont, BrushBlack, penX, PenT)

                tempString = TextDecoder.Decode("", 62498) & CStr(Math.Round(PlateLengths(phaseCount), BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62561)
                tempString = tempString & TextDecoder.Decode("", 62198) & CStr(Math.Round(ConnectionLoads(phaseCount), BinaryResources.GetInt(2)))

                If UnitConversions.IsMetric = True Then
                    tempString = TextDecoder.Decode("", 62498) & CStr(Math.Round(MaxPullOutLoad, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62561)
                    tempString = tempString & TextDecoder.Decode("", 62198) & CStr(Math.Round(MaxConnectionLoad, BinaryResources.GetInt(2)))
                End If
                If UnitConversions.IsSolving = True Then
                    tempString = TextDecoder.Decode("", 62498) & CStr(Math.Round(GlobalMaxPullOutLoad, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62561)
                    tempString = tempString & TextDecoder.Decode("", 62198) & CStr(Math.Round(GlobalMaxConnectionLoad, BinaryResources.GetInt(2)))
                End If

                ' The tip coordinates are no longer needed, so tipX/tipY are reused to anchor the
                ' second label at the plate centre.
                tipX = CInt(xPos + (PlateLocation.X - Xmin) * Xdir * xscale)
                tipY = CInt(yPos + (PlateLocation.Y - Ymin) * Ydir * yscale)

                ' Together with the earlier floor, this cap leaves mCsx equal to that resource
                ' constant whenever mCsx is a number.
                If mCsx >= BinaryResources.GetDouble(8) Then
                    mCsx = BinaryResources.GetDouble(8)
                End If

                ' The second label is pulled back by its width × mCsx and moved by a constant ×
                ' cos(Angle). Its side of the plate therefore follows the nail's horizontal
                ' direction.
                penX = CSng(tipX - graphObj.MeasureString(tempString, CustomFont, BinaryResources.GetInt(41)).ToSize().Width * mCsx + BinaryResources.GetDouble(85) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))

                PenT = CSng(tipY - BinaryResources.GetDouble(17) * graphObj.MeasureString(tempString, CustomFont, BinaryResources.GetInt(41)).ToSize().Height)

                graphObj.DrawString(tempString, CustomFont, BrushBlack, penX, PenT)

            End If

        End Sub

        ''' <summary>
        ''' Draws load leaders with GraphDrawing2.DrawLeader, only when the stage is active. Loads
        ''' are divided by Spacing to give per-unit values. Arrow lengths are those values ×
        ''' drawScaleFactor. Labels show absolute values with projInfo.Pigment appended.
        ''' </summary>
        Public Sub DrawResult(ByRef graphObj As Graphics, ByVal phaseCount As Integer, ByVal xPos As Integer, ByVal yPos As Integer, ByRef xl As GraphDrawing2.GraphSettings, ByVal projInfo As ProjectInfoHelper.ProjectInfo2, ByRef CustomFont As Font, ByRef drawScaleFactor As Double)
            Dim LineArrowMeasure As Double
            If IsActive(phaseCount) Then
                Dim pointX As Integer
                Dim pointY As Integer
                Dim plateX As Integer
                Dim plateY As Integer
                Dim penR As New System.Drawing.Pen(System.Drawing.Color.DarkGreen)
                Dim BrushBlack As New System.Drawing.SolidBrush(System.Drawing.Color.Black)

                Dim xscale As Double = xl.XScale
                Dim yscale As Double = xl.YScale

                Dim Xdir, Ydir As Integer, Xmin As Double, Ymin As Double
                If xl.ReverseXAxis = False Then
                    Xdir = (BinaryResources.GetInt(0))
                    Xmin = xl.Xmin
                Else
                    Xdir = -1
                    Xmin = xl.Xmax
                End If
                If xl.DrawCurve = False Then
                    Ydir = (BinaryResources.GetInt(0))
                    Ymin = xl.Ymin
                Else
                    Ydir = -1
                    Ymin = xl.Ymax
                End If

                pointX = CInt(xPos + (AnchorX - Xmin) * Xdir * xscale)
                pointY = CInt(yPos + (AnchorZ - Ymin) * Ydir * yscale)
                plateX = CInt(xPos + (PlateLocation.X - Xmin) * Xdir * xscale)
                plateY = CInt(yPos + (PlateLocation.Y - Ymin) * Ydir * yscale)

                Dim tempString As String
                Dim Anglem As Double = Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                Dim MaxLoad As Double
                Dim TraceMaxLoad As Double
                Dim skinT As Double

                ' When the guard holds, the angle is corrected for unequal axis scales:
                ' atan(yscale·tan θ / xscale). Math.Atan only returns angles with a non-negative
                ' cosine, so a resource constant is added back when the nail pointed the other
                ' way. An exception leaves Anglem unscaled.
                Try
                    If (Anglem = BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1)) And (Angle = BinaryResources.GetDouble(90)) = CBool(BinaryResources.GetInt(1)) And (Angle = BinaryResources.GetDouble(466)) = CBool(BinaryResources.GetInt(1)) Then
                        Dim tmpAngleM As Double = Anglem
                        Anglem = Math.Atan(yscale * Math.Tan(Anglem) / xscale)
                        If Math.Cos(tmpAngleM) < BinaryResources.GetDouble(8) And Math.Cos(Anglem) > BinaryResources.GetDouble(8) Then
                            Anglem = Anglem + BinaryResources.GetDouble(10)
                        End If
                    End If
                Catch ex As Exception

                End Try

                ' The trace load starts from the stage's NailDepths value. IsMetric replaces it
                ' with MaxPeakValue, and IsSolving with GlobalMaxPeakValue. Each is divided by
                ' Spacing.
                TraceMaxLoad = NailDepths(phaseCount) / Spacing
                If UnitConversions.IsMetric Then
                    TraceMaxLoad = MaxPeakValue / Spacing
                End If
                If UnitConversions.IsSolving Then
                    TraceMaxLoad = GlobalMaxPeakValue / Spacing
                End If

                ' Each branch picks one force: Fx, AxialForce, or Rmax when solving. The leader
                ' leaves the head only when that force differs from the resource constant. It is
                ' then moved to the stage point for that branch: BendingMoments/AxialLoads for Fx,
                ' Diameters/DisplacedY for the others.
                If UnitConversions.IsSolving = CBool(BinaryResources.GetInt(1)) And UnitConversions.IsMetric = CBool(BinaryResources.GetInt(1)) Then
                    MaxLoad = Fx(phaseCount) / Spacing
                    If MaxLoad <> BinaryResources.GetDouble(8) Then
                        pointX = CInt(xPos + (BendingMoments(phaseCount) - Xmin) * Xdir * xscale)
                        pointY = CInt(yPos + (AxialLoads(phaseCount) - Ymin) * Ydir * yscale)
                    End If
                ElseIf Not UnitConversions.IsSolving Then
                    MaxLoad = AxialForce(phaseCount) / Spacing
                    If MaxLoad <> BinaryResources.GetDouble(8) Then
                        pointX = CInt(xPos + (Diameters(phaseCount) - Xmin) * Xdir * xscale)
                        pointY = CInt(yPos + (DisplacedY(phaseCount) - Ymin) * Ydir * yscale)
                    End If
                Else
                    MaxLoad = Rmax / Spacing
                    If MaxLoad <> BinaryResources.GetDouble(8) Then
                        pointX = CInt(xPos + (Diameters(phaseCount) - Xmin) * Xdir * xscale)
                        pointY = CInt(yPos + (DisplacedY(phaseCount) - Ymin) * Ydir * yscale)
                    End If
                End If

                ' The leader's direction is LineArrowMeasure plus a constant, minus the screen
                ' angle, so arrows turn with the nail as drawn.
                If MaxLoad <> BinaryResources.GetDouble(8) Then
                    LineArrowMeasure = BinaryResources.GetDouble(432)
                    tempString = CStr(Math.Round(Math.Abs(MaxLoad), BinaryResources.GetInt(3))) & TextDecoder.Decode("", 58978) & projInfo.Pigment

                    ' When solving and the maximum differs from the force at the head, the head
                    ' force per Spacing is added as a second value on the same label.
                    If UnitConversions.IsSolving AndAlso Rmax <> ForceAtHead Then
                        tempString = tempString & TextDecoder.Decode("", 57650) & CStr(Math.Round(Math.Abs(ForceAtHead / Spacing), BinaryResources.GetInt(3))) & TextDecoder.Decode("", 58978) & projInfo.Pigment & TextDecoder.Decode("", 60313)
                    End If
                    GraphDrawing2.DrawLeader(graphObj, pointX, pointY, MaxLoad * drawScaleFactor, LineArrowMeasure + BinaryResources.GetDouble(10) - Anglem, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), tempString, penR, CustomFont, CBool(BinaryResources.GetInt(0)))

                    ' The trace leader is drawn from the plate centre, and only when its load
                    ' exceeds the resource constant.
                    If TraceMaxLoad > BinaryResources.GetDouble(8) Then
                        tempString = TextDecoder.Decode("", 58243) & CStr(Math.Round(Math.Abs(TraceMaxLoad), BinaryResources.GetInt(3))) & TextDecoder.Decode("", 58978) & projInfo.Pigment
                        GraphDrawing2.DrawLeader(graphObj, plateX, plateY, TraceMaxLoad * drawScaleFactor, LineArrowMeasure + BinaryResources.GetDouble(10) - Anglem, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), tempString, penR, CustomFont, CBool(BinaryResources.GetInt(0)))
                    End If
                End If

                Try
                    ' The shear leader is drawn in dark violet. Its direction is the screen angle
                    ' turned by ElementIndices × a constant ratio. Any exception here is
                    ' swallowed, so the leaders already drawn stay on the graphic.
                    If IncludeShear And Resistance2(phaseCount) > BinaryResources.GetDouble(8) Then
                        MaxLoad = Resistance2(phaseCount) / Spacing

                        pointX = CInt(xPos + (BendingMoments(phaseCount) - Xmin) * Xdir * xscale)
                        pointY = CInt(yPos + (AxialLoads(phaseCount) - Ymin) * Ydir * yscale)

                        skinT = Anglem + ElementIndices(phaseCount) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(11)

                        GraphDrawing2.DrawLeader(graphObj, pointX, pointY, MaxLoad * drawScaleFactor, LineArrowMeasure + BinaryResources.GetDouble(10) - skinT, BinaryResources.GetDouble(9), BinaryResources.GetDouble(8), CStr(Math.Round(Math.Abs(MaxLoad), BinaryResources.GetInt(3))) & TextDecoder.Decode("", 58978) & projInfo.Pigment, Pens.DarkViolet, CustomFont, CBool(BinaryResources.GetInt(0)))
                    End If

                Catch ex As Exception

                End Try

            End If

        End Sub

        ''' <summary>
        ''' Fills two translucent bands along the active nail. Orange shows AxialMatrix and dark
        ''' green shows BendingMatrix, each node offset sideways from the nail by its value. The
        ''' mapping always puts Xmin at the left and Ymax at the top; it does not read ReverseXAxis
        ''' or DrawCurve.
        ''' </summary>
        Public Sub DrawDistribution(ByRef graphObj As Graphics, ByVal phaseCount As Integer, ByVal xPos As Integer, ByVal yPos As Integer, ByRef xl As GraphDrawing2.GraphSettings, ByVal projInfo As ProjectInfoHelper.ProjectInfo2, ByRef CustomFont As Font, ByRef drawScaleFactor As Double, ByRef hatchAlpha As Integer)

            If IsActive(phaseCount) Then

                Dim MicroSteelPenR As New System.Drawing.Pen(System.Drawing.Color.DarkGreen)

                Dim Lz As Integer
                Dim prevX As Integer
                Dim nextX As Integer
                Dim prevY As Integer
                Dim nextY As Integer
                Dim BrushOr As New System.Drawing.SolidBrush(System.Drawing.Color.Orange)

                Dim xscale As Double = xl.XScale
                Dim yscale As Double = xl.YScale
                Dim tempBearingLoad As Double
                Dim AngleNeg As Double
                Dim surfN As New System.Drawing.Drawing2D.GraphicsPath
                Dim surfP As New System.Drawing.Drawing2D.GraphicsPath
                AngleNeg = Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                ' When the nail points toward negative x, AngleNeg is shifted by a constant. The
                ' sin/cos offsets then fall on the same side of the nail whichever way it points.
                If Math.Cos(AngleNeg) < BinaryResources.GetDouble(8) Then
                    AngleNeg = AngleNeg + BinaryResources.GetDouble(398)
                End If

                ' Each outline starts at the head, steps through the nodes from the resource start
                ' index to the last one, ends at EndX/EndZ, and is closed back to the head by
                ' CloseFigure.
                prevX = CInt(xPos + (AnchorX - xl.Xmin) * xscale)
                prevY = CInt(yPos + (xl.Ymax - AnchorZ) * yscale)

                For Lz = BinaryResources.GetInt(1) To LoadVector.GetUpperBound(BinaryResources.GetInt(1))

                    ' Offset in pixels = value × drawScaleFactor / Spacing. Example: a value of 20
                    ' with drawScaleFactor 2 and Spacing 4 moves the node 10 pixels, split by the
                    ' sin and cos of AngleNeg.
                    tempBearingLoad = AxialMatrix(Lz, phaseCount) * drawScaleFactor / Spacing

                    nextX = CInt(xPos + (LoadVector(Lz) - xl.Xmin) * xscale - tempBearingLoad * Math.Sin(AngleNeg))
                    nextY = CInt(yPos + (xl.Ymax - NodeYs(Lz)) * yscale - tempBearingLoad * Math.Cos(AngleNeg))
                    surfN.AddLine(prevX, prevY, nextX, nextY)
                    prevX = nextX
                    prevY = nextY

                Next

                nextX = CInt(xPos + (EndX - xl.Xmin) * xscale)
                nextY = CInt(yPos + (xl.Ymax - EndZ) * yscale)
                surfN.AddLine(prevX, prevY, nextX, nextY)

                surfN.CloseFigure()
                ' hatchAlpha replaces only the alpha channel, so both bands stay see-through over
                ' the nail and each other.
                BrushOr.Color = System.Drawing.Color.FromArgb(hatchAlpha, BrushOr.Color.R, BrushOr.Color.G, BrushOr.Color.B)
                graphObj.FillPath(BrushOr, surfN)
                prevX = CInt(xPos + (AnchorX - xl.Xmin) * xscale)
                prevY = CInt(yPos + (xl.Ymax - AnchorZ) * yscale)
                For Lz = BinaryResources.GetInt(1) To LoadVector.GetUpperBound(BinaryResources.GetInt(1))

                    tempBearingLoad = BendingMatrix(Lz, phaseCount) * drawScaleFactor / Spacing

                    nextX = CInt(xPos + (LoadVector(Lz) - xl.Xmin) * xscale - tempBearingLoad * Math.Sin(AngleNeg))
                    nextY = CInt(yPos + (xl.Ymax - NodeYs(Lz)) * yscale - tempBearingLoad * Math.Cos(AngleNeg))
                    surfP.AddLine(prevX, prevY, nextX, nextY)
                    prevX = nextX
                    prevY = nextY

                Next

                nextX = CInt(xPos + (EndX - xl.Xmin) * xscale)
                nextY = CInt(yPos + (xl.Ymax - EndZ) * yscale)
                surfP.AddLine(prevX, prevY, nextX, nextY)

                surfP.CloseFigure()

                BrushOr.Color = System.Drawing.Color.DarkGreen
                BrushOr.Color = System.Drawing.Color.FromArgb(hatchAlpha, BrushOr.Color.R, BrushOr.Color.G, BrushOr.Color.B)
                graphObj.FillPath(BrushOr, surfP)

            End If

        End Sub

        ''' <summary>
        ''' nodeOrMidpt picks the result family: 0 for the stress check, 1 for shear, 2 for bending.
        ''' resultType picks 0 for the per-strand value, 1 for the stored maximum, or 2 for the
        ''' third stored value. Any other code leaves stressValue at 0. After an exception the
        ''' default Color structure is returned.
        ''' </summary>
        Public Function SupportStressColor(ByRef strand As Integer, ByRef nodeOrMidpt As Integer, ByRef resultType As Integer) As Color
            Dim tempColor As Color
            Dim stressValue As Double
            Try

                Select Case nodeOrMidpt
                    Case 0
                        Select Case resultType
                            Case 0
                                stressValue = StressCheck(strand)
                            Case 1
                                stressValue = StressCheckMax
                            Case 2
                                stressValue = AverageForce
                        End Select
                    Case 1
                        Select Case resultType
                            Case 0
                                stressValue = ShearStress(strand)
                            Case 1
                                stressValue = AreaFactor
                            Case 2
                                stressValue = GlobalMaxTensionRatio
                        End Select
                    Case 2
                        Select Case resultType
                            Case 0
                                stressValue = BendingStress(strand)

                            Case 1
                                stressValue = BendingStressMax

                            Case 2
                                stressValue = AnchorCapacity2
                        End Select
                End Select

                tempColor = UnitConversions.interpolatedColor(stressValue)

            Catch ex As Exception

            End Try
            Return tempColor
        End Function

        ''' <summary>
        ''' ResetNailXZ must run first. The upper bound of LoadVector it sets becomes the node count
        ''' for the per-node arrays. Every ReDim here discards earlier results, so calling this
        ''' clears the nail's analysis.
        ''' </summary>
        Public Sub SetNailElements(ByVal phaseCount As Integer, ByRef ElementsPerNail As Integer, ByRef ElementLength As Double)
            Dim i As Integer

            ResetNailXZ(ElementsPerNail, ElementLength)
            i = LoadVector.GetUpperBound(BinaryResources.GetInt(1))
            ResetSkinElementResults(phaseCount, i)
            ResetStageResults(phaseCount)

        End Sub
        Public Sub ResetNailXZ(ByRef ElementsPerNail As Integer, ByRef ElementLength As Double)
            Dim i As Integer
            Dim L As Integer

            ' Node count starts from Lfree / ElementLength, rounded by CInt. It is raised to
            ' ElementsPerNail, a constant is added, and it is floored at a resource minimum.
            ' Example: Lfree 6 and ElementLength 0.5 give 12, which stays 12 when ElementsPerNail
            ' is 10.
            L = CInt(Lfree / ElementLength)
            If L < ElementsPerNail Then
                L = ElementsPerNail
            End If
            L = L + BinaryResources.GetInt(0)
            If L < BinaryResources.GetInt(15) Then
                L = BinaryResources.GetInt(15)
            End If
            ReDim LoadVector(L)
            ReDim NodeYs(L)
            ' The head, the bond start and the tip (EndX/EndZ) are fixed nodes. Another index
            ' repeats the bond start, so the interior loop steps from there.
            StartX = AnchorX - Lfree * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            StartZ = AnchorZ - Lfree * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            LoadVector(BinaryResources.GetInt(1)) = AnchorX
            NodeYs(BinaryResources.GetInt(1)) = AnchorZ
            LoadVector(BinaryResources.GetInt(0)) = StartX
            NodeYs(BinaryResources.GetInt(0)) = StartZ
            LoadVector(BinaryResources.GetInt(3)) = StartX
            NodeYs(BinaryResources.GetInt(3)) = StartZ
            LoadVector(L) = EndX
            NodeYs(L) = EndZ

            Dim AddLx, AddLz As Double

            ' Interior steps divide Lfix evenly over the nodes between the repeated bond start and
            ' the tip. The steps run against the angle direction, which matches how the bond start
            ' was set back from the head.
            AddLx = -Lfix / (L - BinaryResources.GetInt(3)) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            AddLz = -Lfix / (L - BinaryResources.GetInt(3)) * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

            For i = BinaryResources.GetInt(2) To L - BinaryResources.GetInt(0)
                LoadVector(i) = StartX + AddLx * (i - BinaryResources.GetInt(3))
                NodeYs(i) = StartZ + AddLz * (i - BinaryResources.GetInt(3))
            Next

        End Sub
        ''' <summary>
        ''' Each per-node array spans nodes 0..nNodes and strands 0..strandnum. ReDim without
        ''' Preserve sets every entry back to zero.
        ''' </summary>
        Public Sub ResetSkinElementResults(ByRef strandnum As Integer, ByRef nNodes As Integer)

            ReDim CouplingMatrix(nNodes, strandnum)
            ReDim ShearForceMatrix(nNodes, strandnum)
            ReDim MassMatrix(nNodes, strandnum)

            ReDim BondStress(nNodes, strandnum)
            ReDim CapacityRows(nNodes, strandnum)
            ReDim CumulativeForce(nNodes, strandnum)

            ReDim AxialMatrix(nNodes, strandnum)
            ReDim BendingMatrix(nNodes, strandnum)
            ReDim BondCapacities(nNodes, strandnum)
            ReDim ConstraintMatrix(nNodes, strandnum)

            ReDim DampingMatrix(nNodes, strandnum)
            ReDim AnchorForce(nNodes, strandnum)

        End Sub

        ''' <summary>
        ''' Every per-stage array spans 0..stageCnt, so phaseCount is a valid index into each.
        ''' InfluenceMatrix also has a fixed first dimension from a resource count.
        ''' </summary>
        Public Sub ResetStageResults(ByRef stageCnt As Integer)

            ReDim NailDepths(stageCnt)
            ReDim Depth(stageCnt)
            ReDim DisplacementY(stageCnt)
            ReDim BondStresses(stageCnt)

            ReDim BendingMoments(stageCnt)
            ReDim AxialLoads(stageCnt)
            ReDim Curvature(stageCnt)

            ReDim Diameters(stageCnt)
            ReDim DisplacedY(stageCnt)
            ReDim Rotations(stageCnt)

            ReDim Resistance2(stageCnt)
            ReDim Displacement(stageCnt)
            ReDim ElementIndices(stageCnt)

            ReDim Pall(stageCnt)
            ReDim PallGEO(stageCnt)
            ReDim PallSTR(stageCnt)

            ReDim Pult(stageCnt)
            ReDim PultGEO(stageCnt)
            ReDim PultSTR(stageCnt)

            ReDim AnchorCapacity(stageCnt)
            ReDim FS_GEO(stageCnt)
            ReDim StageYs(stageCnt)

            ReDim Fx(stageCnt)
            ReDim AxialForce(stageCnt)

            ReDim StressCheck(stageCnt)
            ReDim BendingStress(stageCnt)
            ReDim Resistance(stageCnt)
            ReDim ShearStress(stageCnt)

            ReDim InfluenceMatrix(BinaryResources.GetInt(16) - 1, stageCnt)

            ReDim Mobilization(stageCnt)
            ReDim FacingAnchors(stageCnt)
            ReDim Buckling(stageCnt)
            ReDim Capacities(stageCnt)

            ReDim ConnectionLoads(stageCnt)
            ReDim PlateLengths(stageCnt)

            ReDim BendingResults(stageCnt)
            ReDim DisplacementResults(stageCnt)
            ReDim Bending(stageCnt)

        End Sub

        ''' <summary>
        ''' Fills the bond stress, stiffness and pressure force at each node from the soil there,
        ''' then sums the bond stress along the nail into CumulativeForce. ResetNailXZ and
        ''' ResetSkinElementResults must already have sized LoadVector, NodeYs and the node arrays.
        ''' TiebackIndex must index useStrength.
        ''' </summary>
        Public Sub SetNailSkinFrictionsAtEachNode(ByRef strandnum As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef useFosVis As Boolean, ByRef useContinuumFOS As Boolean, ByRef useStrength() As Calculations.Tieback, ByRef soilSteel As CountryLookup.ProjectModel)
            Dim i As Integer
            Dim lastNode As Integer
            Dim unitFactor As Double
            Dim soilY As Double
            Dim FsGEO As Double = BinaryResources.GetDouble(9)

            ' unitFactor is a resource constant for one unit system. Otherwise it is the project
            ' Offset, multiplied by a further constant for a second unit code. It scales the bond
            ' force term below.
            If section.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then
                Dim tempMeterToFt As Double = BinaryResources.GetDouble(9) / section.ProjectInfo.Offset
                unitFactor = BinaryResources.GetDouble(235)
            Else
                Dim tempFtToMeter As Double = BinaryResources.GetDouble(9) / section.ProjectInfo.Offset
                unitFactor = (section.ProjectInfo.Offset)
                If section.ProjectInfo.UnitSystem = BinaryResources.GetInt(16) Then
                    unitFactor = unitFactor * BinaryResources.GetDouble(236)
                End If
            End If

            BondStress(BinaryResources.GetInt(1), strandnum) = BinaryResources.GetDouble(8)
            BondStress(BinaryResources.GetInt(0), strandnum) = BinaryResources.GetDouble(8)
            Emat = soilSteel.RebarSteel(useStrength(TiebackIndex).RebarMatIndex).E
            soilY = soilSteel.RebarSteel(useStrength(TiebackIndex).RebarMatIndex).Fb

            Dim localTcorroded As Double = ReturnTloss(strandnum, useStrength(TiebackIndex))
            ' The corrosion loss is stored per strand only when both loss flags are set. The
            ' section properties below use the local value in every case.
            If UsePercentageLoss = True And UseCapacityLoss(strandnum) = True Then
                Tcorroded(strandnum) = localTcorroded
            End If
            Depth(strandnum) = ReturnNailIxx(useStrength(TiebackIndex), localTcorroded)
            DisplacementY(strandnum) = ReturnNailSxx(useStrength(TiebackIndex), localTcorroded)
            BondStresses(strandnum) = ReturnMcap(DisplacementY(strandnum), soilY, section.ProjectInfo)

            Dim GroutK As Double = useStrength(TiebackIndex).Dfix
            Dim steelE As Double = soilSteel.RebarSteel(useStrength(TiebackIndex).RebarMatIndex).E

            lastNode = LoadVector.GetUpperBound(BinaryResources.GetInt(1))

            FsGEO = section.ReturnFSgeoSoilNails(strandnum, codeSet, useContinuumFOS)

            For i = BinaryResources.GetInt(3) To lastNode

                Dim tempS As EarthPressure.SoilLayer2
                tempS = UnitConversions.SoilAt_XYZ_DS(strandnum, LoadVector(i), NodeYs(i), section, boring, soilLayers, codeSet, CBool(BinaryResources.GetInt(1)), useFosVis, useContinuumFOS, CBool(BinaryResources.GetInt(0)), soilSteel.Slabs, soilSteel, BinaryResources.GetDouble(8))
                ' Dividing the soil's nail bond by FsGEO gives the allowable bond at each node.
                ' The ultimate is found later by multiplying back by the same factor.
                BondStress(i, strandnum) = tempS.BondNails / FsGEO

                CapacityRows(i, strandnum) = tempS.Ks_Nails
                ' A negative PL is raised to the resource floor before it is multiplied by the
                ' project Depth and Width, so the pressure force is never taken from a negative
                ' pressure.
                If tempS.PL < BinaryResources.GetDouble(8) Then
                    tempS.PL = BinaryResources.GetDouble(8)
                End If
                AnchorForce(i, strandnum) = tempS.PL * section.ProjectInfo.Depth * section.ProjectInfo.Width

                ' The transfer length is computed only for nodes whose stiffness exceeds the
                ' resource constant. Other nodes get that constant instead, so CalcTransferLength
                ' never sees a non-positive stiffness.
                If CapacityRows(i, strandnum) > BinaryResources.GetDouble(8) Then
                    DampingMatrix(i, strandnum) = CalcTransferLength(Depth(strandnum), CapacityRows(i, strandnum), steelE, GroutK, section.ProjectInfo)
                Else
                    DampingMatrix(i, strandnum) = BinaryResources.GetDouble(8)
                End If

            Next

            Dim ElementLength As Double
            Dim ConstantForce As Double

            ConstantForce = BinaryResources.GetDouble(17) * useStrength(TiebackIndex).Dfix * BinaryResources.GetDouble(10) * unitFactor / section.ProjectInfo.Scale

            ' The loop walks downward from near the tip (the last node is EndX/EndZ). Each step
            ' adds one segment's trapezoid, length × (sum of its two end bond stresses) ×
            ' ConstantForce, to the running total of the neighbouring higher index. Example:
            ' length 0.5, bonds 2 and 4, ConstantForce 1 adds 3.
            For i = lastNode - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1

                ElementLength = Math.Sqrt((LoadVector(i) - LoadVector(i + BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11) + (NodeYs(i) - NodeYs(i + BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11))
                CumulativeForce(i, strandnum) = CumulativeForce(i + BinaryResources.GetInt(0), strandnum) + ElementLength * (BondStress(i + BinaryResources.GetInt(0), strandnum) + BondStress(i, strandnum)) * ConstantForce
            Next

            ' The entry read here is the head node that ResetNailXZ set to AnchorX/AnchorZ.
            ' PallGEO is therefore the bond total over the nail. Multiplying by FsGEO undoes the
            ' division made at each node.
            PallGEO(strandnum) = CumulativeForce(BinaryResources.GetInt(1), strandnum)
            PultGEO(strandnum) = PallGEO(strandnum) * FsGEO

            FS_GEO(strandnum) = FsGEO

        End Sub

    End Class
End Module
