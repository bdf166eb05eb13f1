Imports System.Drawing.Drawing2D
Imports System.Math

Partial Module AnchorModule
    Partial Public Class SoilReinforcement

        ''' <summary>
        ''' Draws one reinforcement in world-to-screen coordinates: a style that depends on Type for
        ''' the bonded part, the full length from the end point to the head, a short tick at the
        ''' head, and an optional stress label. Type 0 also checks whether the material at Index in
        ''' project.SteelStrips is a steel grid. Pens and brushes created here are not disposed in
        ''' this method.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByVal tieback As Calculations.Tieback, ByVal stage As Integer, ByVal originX As Integer, ByVal originY As Integer, ByRef plot As GraphDrawing2.GraphSettings, ByVal info As ProjectInfoHelper.ProjectInfo2, ByRef useAlpha As Boolean, ByRef alpha As Integer, ByRef showStress As Boolean, ByRef stressMode As Integer, ByRef labelFont As Font, ByRef project As CountryLookup.ProjectModel)
            Dim headPx As Integer, headPy As Integer, freePx As Integer, freePy As Integer, tick1Px As Integer, endPx As Integer, endPy As Integer, tick1Py As Integer, tick2Px As Integer, tick2Py As Integer
            Dim linePen As New Pen(Color.DimGray), labelX, labelY As Single
            Dim textBrush As New SolidBrush(Color.Black)
            Dim tickDx, tickDz As Double
            ' Both axis scales come from the plot settings. Every world-to-pixel conversion below
            ' has the form origin + (value - min) * dir * scale.
            Dim scaleX As Double = plot.XScale, scaleY As Double = plot.YScale

            ' dirX/dirY and minX/minZ pick the reference edge and the sign for each axis. When an
            ' axis is flipped, its max becomes the reference and the sign is -1. Example: HeadX=2,
            ' Xmax=10, scaleX=20, originX=50 with ReverseXAxis gives 50 + (2-10)*(-1)*20 = 210.
            Dim dirX, dirY As Integer, minX, minZ As Double
            ' When ReverseXAxis is off, the sign comes from a resource value and the reference is
            ' Xmin.
            If Not plot.ReverseXAxis Then
                dirX = BinaryResources.GetInt(0) : minX = plot.Xmin
            Else
                dirX = -1 : minX = plot.Xmax
            End If
            ' DrawCurve flips the vertical axis here, so it decides which of Ymin or Ymax is the
            ' reference edge.
            If Not plot.DrawCurve Then
                dirY = BinaryResources.GetInt(0) : minZ = plot.Ymin
            Else
                dirY = -1 : minZ = plot.Ymax
            End If
            ' The head is the reinforcement's anchor point on screen. Assigning Double to Integer
            ' rounds the pixel position.
            headPx = originX + (HeadX - minX) * dirX * scaleX
            headPy = originY + (HeadZ - minZ) * dirY * scaleY
            ' The free point lies Lfree back from the head along Angle, where Angle is scaled by a
            ' ratio of two resource constants before Cos/Sin. The stretch from the end point to
            ' this point is the part drawn with the Type-specific style.
            freePx = originX + (HeadX - Lfree * Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - minX) * dirX * scaleX
            freePy = originY + (HeadZ - Lfree * Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - minZ) * dirY * scaleY

            ' The end point is the far tip of the reinforcement. The bonded segment is drawn from
            ' here to the free point.
            endPx = originX + (EndPointX - minX) * dirX * scaleX
            endPy = originY + (EndPointZ - minZ) * dirY * scaleY
            ' These are the default pen settings, used when the reinforcement is not active in
            ' this stage. In that case no Type branch runs and only the full line and the head
            ' tick are drawn.
            linePen.Color = Color.DimGray
            linePen.DashStyle = CType(BinaryResources.GetInt(0), DashStyle)
            linePen.Width = BinaryResources.GetFloat(1)
            ' The Type-specific drawing happens only for stages where this reinforcement is
            ' active. Types other than 0, 1 and 2 fall through the Select and keep the default
            ' pen.
            If IsActive(stage) Then
                Select Case Type
                    Case 0
                        ' Non-grid steel strips are drawn as one crimson line. Its width is at
                        ' least a resource minimum, and it grows with Ec times info.Span times
                        ' scaleX, so thick strips keep their scaled width.
                        If Not project.SteelStrips(Index).Is_SteelGrid() Then
                            linePen.DashStyle = CType(BinaryResources.GetInt(1), DashStyle)
                            linePen.Color = Color.Crimson
                            linePen.Width = BinaryResources.GetFloat(1)
                            ' Math.Max keeps the line visible when the scaled physical width would
                            ' be thinner than the minimum pen width.
                            linePen.Width = Math.Max(linePen.Width, project.SteelStrips(Index).Ec * info.Span * scaleX)
                            If useAlpha Then linePen.Color = Color.FromArgb(alpha, linePen.Color.R, linePen.Color.G, linePen.Color.B)
                            g.DrawLine(linePen, endPx, endPy, freePx, freePy)
                        Else
                            ' For the grid case the pixel vector from the end point to the free
                            ' point is split into evenly spaced marker positions.
                            Dim spanX As Double = freePx - endPx
                            Dim spanZ As Double = freePy - endPy
                            ' The marker arrays are sized from a resource count. The loop bounds
                            ' below must stay inside this size.
                            Dim pointsX(BinaryResources.GetInt(22) - 1) As Single, pointsZ(BinaryResources.GetInt(22) - 1) As Single
                            pointsX(BinaryResources.GetInt(1)) = endPx : pointsZ(BinaryResources.GetInt(1)) = endPy
                            For l As Integer = BinaryResources.GetInt(0) To BinaryResources.GetInt(21) Step BinaryResources.GetInt(0)
                                ' Each marker lies at fraction l divided by a resource divisor
                                ' along the vector from the first array entry, which holds the end
                                ' point.
                                pointsX(l) = pointsX(BinaryResources.GetInt(1)) + spanX * l / BinaryResources.GetDouble(85)
                                pointsZ(l) = pointsZ(BinaryResources.GetInt(1)) + spanZ * l / BinaryResources.GetDouble(85)
                            Next
                            linePen.DashStyle = CType(BinaryResources.GetInt(1), DashStyle)
                            linePen.Color = Color.Crimson
                            linePen.Width = BinaryResources.GetFloat(2)
                            ' The grid width scales with the rebar diameter instead of Ec. The
                            ' crimson line is drawn first, and the black markers are drawn on top
                            ' of it.
                            linePen.Width = Math.Max(linePen.Width, project.SteelStrips(Index).Rebar.Diameter * info.Span * scaleX)
                            If useAlpha Then linePen.Color = Color.FromArgb(alpha, linePen.Color.R, linePen.Color.G, linePen.Color.B)
                            g.DrawLine(linePen, endPx, endPy, freePx, freePy)
                            linePen.Color = Color.Black
                            ' Small black ellipses mark each interpolated point. The pen is then
                            ' set back to crimson, so the later full-length line keeps the bonded
                            ' colour.
                            For l As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(21) Step BinaryResources.GetInt(0)
                                g.DrawEllipse(linePen, pointsX(l), pointsZ(l), BinaryResources.GetFloat(1), BinaryResources.GetFloat(1))
                            Next
                            linePen.Color = Color.Crimson
                        End If
                    ' Type 1 uses the same marker layout as a steel grid but draws in dark gray.
                    ' It also reads its width from project.SteelStrips(Index).Rebar.Diameter.
                    Case 1
                        Dim spanX As Double = freePx - endPx
                        Dim spanZ As Double = freePy - endPy
                        Dim pointsX(BinaryResources.GetInt(22) - 1) As Single, pointsZ(BinaryResources.GetInt(22) - 1) As Single
                        pointsX(BinaryResources.GetInt(1)) = endPx : pointsZ(BinaryResources.GetInt(1)) = endPy
                        For l As Integer = BinaryResources.GetInt(0) To BinaryResources.GetInt(21) Step BinaryResources.GetInt(0)
                            pointsX(l) = pointsX(BinaryResources.GetInt(1)) + spanX * l / BinaryResources.GetDouble(85)
                            pointsZ(l) = pointsZ(BinaryResources.GetInt(1)) + spanZ * l / BinaryResources.GetDouble(85)
                        Next
                        linePen.DashStyle = CType(BinaryResources.GetInt(1), DashStyle)
                        linePen.Color = Color.DarkGray
                        linePen.Width = BinaryResources.GetFloat(2)
                        linePen.Width = Math.Max(linePen.Width, project.SteelStrips(Index).Rebar.Diameter * info.Span * scaleX)
                        If useAlpha Then linePen.Color = Color.FromArgb(alpha, linePen.Color.R, linePen.Color.G, linePen.Color.B)
                        g.DrawLine(linePen, endPx, endPy, freePx, freePy)
                        linePen.Color = Color.Black
                        For l As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(21) Step BinaryResources.GetInt(0)
                            g.DrawEllipse(linePen, pointsX(l), pointsZ(l), BinaryResources.GetFloat(1), BinaryResources.GetFloat(1))
                        Next
                        linePen.Color = Color.DarkGray
                    ' Type 2 is a plain dark-green line of fixed resource width, with no scaling
                    ' by material size.
                    Case 2
                        linePen.DashStyle = CType(BinaryResources.GetInt(1), DashStyle)
                        linePen.Color = Color.DarkGreen
                        linePen.Width = BinaryResources.GetFloat(2)
                        If useAlpha Then linePen.Color = Color.FromArgb(alpha, linePen.Color.R, linePen.Color.G, linePen.Color.B)
                        g.DrawLine(linePen, endPx, endPy, freePx, freePy)
                End Select
            End If
            ' From here on, the pen still carries the width and colour left by the Type branch,
            ' unless stress colouring replaces the colour.
            If useAlpha Then linePen.Color = Color.FromArgb(alpha, linePen.Color.R, linePen.Color.G, linePen.Color.B)
            Try
                ' This stress lookup is wrapped in Try, so an exception in it leaves the current
                ' colour unchanged.
                If showStress And IsActive(stage) Then linePen.Color = SupportStressColor(stage, BinaryResources.GetInt(3), stressMode)
            Catch ex As Exception

            End Try
            If useAlpha Then linePen.Color = Color.FromArgb(alpha, linePen.Color.R, linePen.Color.G, linePen.Color.B)
            ' This second lookup uses a different quantity selector and is not wrapped in Try.
            ' When stress display is on, its colour is the one the full-length line is drawn with.
            If IsActive(stage) And showStress Then linePen.Color = SupportStressColor(stage, BinaryResources.GetInt(0), stressMode)
            ' The whole length from the end point to the head is drawn over the bonded segment
            ' already drawn.
            g.DrawLine(linePen, endPx, endPy, headPx, headPy)
            ' The half-length of the head tick scales with tieback.Dfix, info.Span and a resource
            ' factor.
            Dim plateSize As Double = tieback.Dfix * info.Span * BinaryResources.GetDouble(50)
            tickDx = plateSize * Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            tickDz = plateSize * Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            ' The tick runs from head+(tickDx,tickDz) to head-(tickDx,tickDz), so it is centred on
            ' the head along the reinforcement's direction. It is converted to pixels with the
            ' same axis mapping as before.
            tick1Px = originX + (HeadX + tickDx - minX) * dirX * scaleX
            tick2Px = originX + (HeadX - tickDx - minX) * dirX * scaleX
            tick1Py = originY + (HeadZ + tickDz - minZ) * dirY * scaleY
            tick2Py = originY + (HeadZ - tickDz - minZ) * dirY * scaleY
            linePen.Width = BinaryResources.GetFloat(1)
            linePen.Color = Color.DarkGreen
            ' The head tick is always dark green with the minimum width, whatever stress colour
            ' was used above.
            g.DrawLine(linePen, tick1Px, tick1Py, tick2Px, tick2Py)
            ' The numeric label appears only for an active stage with stress shown and the
            ' UnitConversions.ShowMeshLines flag set.
            If IsActive(stage) And showStress And UnitConversions.ShowMeshLines Then
                Dim bendingText As String
                ' The value starts as the stage bending stress. IsMetric replaces it with the peak
                ' value, then IsSolving replaces that with the global value. Because IsSolving is
                ' checked last, it wins when both flags are set.
                bendingText = Round(BendingStress(stage), BinaryResources.GetInt(2))
                If UnitConversions.IsMetric Then bendingText = Round(PeakShearStress, BinaryResources.GetInt(2))
                If UnitConversions.IsSolving Then bendingText = Round(GlobalShearStress, BinaryResources.GetInt(2))
                ' Each value gets a decoded text prefix. The two parts are then joined with a
                ' decoded separator.
                bendingText = TextDecoder.Decode("", 61064) & bendingText
                Dim axialText As String = Round(AxialStress(stage), BinaryResources.GetInt(2))
                If UnitConversions.IsMetric Then axialText = Round(PeakAxialStress, BinaryResources.GetInt(2))
                If UnitConversions.IsSolving Then axialText = Round(GlobalAxialStress, BinaryResources.GetInt(2))
                axialText = TextDecoder.Decode("", 61930) & axialText
                ' The label holds the bending-related value first, followed by the axial value.
                Dim labelText As String = bendingText & TextDecoder.Decode("", 58221) & axialText
                ' direction is the sign of the cosine of the angle. It is raised to a resource
                ' floor, which limits how far the label can shift horizontally.
                Dim direction As Double = Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Abs(Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
                If direction < BinaryResources.GetDouble(8) Then direction = BinaryResources.GetDouble(8)
                ' The label is shifted left of the end point by its measured width times
                ' direction, and raised by a resource multiple of its height. The layout width is
                ' capped by a resource value.
                labelX = endPx - g.MeasureString(labelText, labelFont, BinaryResources.GetInt(41)).ToSize.Width * direction
                labelY = endPy - BinaryResources.GetDouble(17) * g.MeasureString(labelText, labelFont, BinaryResources.GetInt(41)).ToSize.Height
                g.DrawString(labelText, labelFont, textBrush, labelX, labelY)
            End If
        End Sub
        ''' <summary>
        ''' Draws a force leader for an active stage. It starts at a stage-dependent point, its
        ''' length is proportional to the force per unit spacing, and its label shows the rounded
        ''' magnitude followed by info.Pigment.
        ''' </summary>
        Public Sub DrawResult(ByRef g As Graphics, ByVal stage As Integer, ByVal originX As Integer, ByVal originY As Integer, ByRef plot As GraphDrawing2.GraphSettings, ByVal info As ProjectInfoHelper.ProjectInfo2, ByRef labelFont As Font, ByRef lengthScale As Double)
            ' Nothing is drawn for inactive stages. The axis mapping below matches the one used in
            ' Draw.
            If IsActive(stage) Then
                Dim posX, posY As Integer
                Dim linePen As New Pen(Color.DarkGreen), value As Double, angleOffset As Double
                Dim scaleX As Double = plot.XScale, scaleY As Double = plot.YScale
                Dim dirX, dirY As Integer, minX As Double, minZ As Double
                If Not plot.ReverseXAxis Then
                    dirX = BinaryResources.GetInt(0) : minX = plot.Xmin
                Else
                    dirX = -1 : minX = plot.Xmax
                End If
                If Not plot.DrawCurve Then
                    dirY = BinaryResources.GetInt(0) : minZ = plot.Ymin
                Else
                    dirY = -1 : minZ = plot.Ymax
                End If
                ' This is the head position as an initial value. Every branch below that draws
                ' overwrites it with a stage-specific point.
                posX = originX + (HeadX - minX) * dirX * scaleX
                posY = originY + (HeadZ - minZ) * dirY * scaleY

                ' The leader angle uses the same angle conversion as Draw. The guarded block may
                ' replace it with an angle corrected for unequal X and Y scales.
                Dim leaderAngle As Double = Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

                ' The Atan correction maps the world angle into screen space using the scale
                ' ratio. When the cosine changes sign during that mapping, a resource offset is
                ' added to return the angle to the original half-plane. Exceptions are ignored.
                Try
                    If If(leaderAngle = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) And If(Angle = BinaryResources.GetDouble(90), 1, 0) = BinaryResources.GetInt(1) And If(Angle = BinaryResources.GetDouble(466), 1, 0) = BinaryResources.GetInt(1) Then
                        Dim previousAngle As Double = leaderAngle
                        leaderAngle = Atan(scaleY * Tan(leaderAngle) / scaleX)
                        If Cos(previousAngle) < BinaryResources.GetDouble(8) And Cos(leaderAngle) > BinaryResources.GetDouble(8) Then leaderAngle += BinaryResources.GetDouble(10)
                    End If
                Catch ex As Exception

                End Try

                Dim label As String
                ' When both IsSolving and IsMetric are set, the leader uses axial force per
                ' spacing. It is anchored at the stage's BendingMoments/DeformedZs coordinates.
                If If(UnitConversions.IsSolving, 1, 0) = BinaryResources.GetInt(1) And If(UnitConversions.IsMetric, 1, 0) = BinaryResources.GetInt(1) Then
                    value = AxialForce(stage) / Spacing
                    ' A zero value exits without drawing anything, so no zero-length leader or "0"
                    ' label appears.
                    If value = BinaryResources.GetDouble(8) Then Exit Sub
                    posX = originX + (BendingMoments(stage) - minX) * dirX * scaleX
                    posY = originY + (DeformedZs(stage) - minZ) * dirY * scaleY
                ElseIf Not UnitConversions.IsSolving Then
                    value = HorizontalForces(stage) / Spacing
                    If value = BinaryResources.GetDouble(8) Then Exit Sub
                    posX = originX + (DisplacedXs(stage) - minX) * dirX * scaleX
                    posY = originY + (DisplacedZs(stage) - minZ) * dirY * scaleY
                Else
                    value = Rmax / Spacing
                    If value = BinaryResources.GetDouble(8) Then Exit Sub
                    posX = originX + (DisplacedXs(stage) - minX) * dirX * scaleX
                    posY = originY + (DisplacedZs(stage) - minZ) * dirY * scaleY
                End If
                angleOffset = BinaryResources.GetDouble(432)
                ' The label shows the absolute value, so the sign affects only the leader
                ' direction through value * lengthScale. The decoded unit text and info.Pigment
                ' follow the number.
                label = Round(Math.Abs(value), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60255) & info.Pigment

                If UnitConversions.IsSolving Then
                    ' When the alternative maximum differs from Rmax, it is appended to the label
                    ' with its own unit and closing text.
                    If Rmax <> AltRmax Then label = label & TextDecoder.Decode("", 63606) & Round(Math.Abs(AltRmax), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60255) & info.Pigment & TextDecoder.Decode("", 57667)
                End If

                ' The leader is drawn at an angle made from the fixed offset, a resource constant
                ' and the corrected leaderAngle. Its length is value * lengthScale, so a negative
                ' value points the other way.
                GraphDrawing2.DrawLeader(g, posX, posY, value * lengthScale, angleOffset + BinaryResources.GetDouble(10) - leaderAngle, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), label, linePen, labelFont, BinaryResources.GetInt(0) <> 0)
            End If
        End Sub
        ''' <summary>
        ''' Returns a colour from UnitConversions.interpolatedColor. quantity picks stress check,
        ''' axial or bending/shear. mode picks the per-stage value for stage Ref, the peak, or the
        ''' global value. Combinations not listed leave SSc at 0. If an exception occurs, the
        ''' function returns the default Color.
        ''' </summary>
        Public Function SupportStressColor(ByRef Ref As Integer, ByRef quantity As Integer, ByRef mode As Integer) As Color
            Dim SSc As Double
            Try
                ' Quantity 0 uses StressCheck for the stage, or StressCheckMax, or Factor. Mode 2
                ' here reads Factor, not a stress.
                Select Case quantity
                    Case 0
                        Select Case mode
                            Case 0
                                SSc = Me.StressCheck(Ref)
                            Case 1
                                SSc = Me.StressCheckMax
                            Case 2
                                SSc = Factor
                        End Select
                    Case 1
                        Select Case mode
                            Case 0
                                SSc = AxialStress(Ref)
                            Case 1
                                SSc = PeakAxialStress
                            Case 2
                                SSc = GlobalAxialStress
                        End Select
                    Case 2
                        Select Case mode
                            Case 0
                                SSc = BendingStress(Ref) : Case 1 : SSc = PeakShearStress : Case 2 : SSc = GlobalShearStress
                        End Select
                End Select
                ' Only the chosen scalar decides the colour. Any colour scale or limits belong to
                ' interpolatedColor.
                Return UnitConversions.interpolatedColor(SSc)
            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' Builds the ground surface for the stage once, then moves every reinforcement in the
        ''' array onto it using the same Lfix. A Nothing array is ignored.
        ''' </summary>
        Public Sub RepositionReinforcement(ByRef Reinf() As SoilReinforcement, ByRef Section As SummaryTableBuilder.DesignSection, ByRef Stage As Integer, ByRef Lfix As Double)
            If Reinf IsNot Nothing Then
                Dim surfaceXs() As Double, surfaceZs() As Double
                SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(Stage, Section, surfaceXs, surfaceZs, BinaryResources.GetInt(0) <> 0)
                ' The loop starts at a resource index and ends at the array's upper bound. Entries
                ' before the start index are not moved.
                For l As Integer = BinaryResources.GetInt(1) To Reinf.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    RepositionReinforcement(Reinf(l), surfaceXs, surfaceZs, Lfix)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Single-item overload. It builds the ground surface for the stage and then uses the
        ''' array-based overload.
        ''' </summary>
        Public Sub RepositionReinforcement(ByRef Reinf As SoilReinforcement, ByRef Section As SummaryTableBuilder.DesignSection, ByRef Stage As Integer, ByRef Lfix As Double)
            Dim surfaceXs() As Double, surfaceZs() As Double
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(Stage, Section, surfaceXs, surfaceZs, BinaryResources.GetInt(0) <> 0)
            RepositionReinforcement(Reinf, surfaceXs, surfaceZs, Lfix)
        End Sub
        ''' <summary>
        ''' Finds where the line through the current head, with slope Tan of the converted angle,
        ''' crosses the ground surface. The head is then placed Lfix further along the angle from
        ''' that crossing. If there is no crossing, the head stays where it is.
        ''' </summary>
        Public Sub RepositionReinforcement(ByRef Reinf As SoilReinforcement, ByRef surfaceXs() As Double, ByRef surfaceZs() As Double, ByRef Lfix As Double)
            Dim Ang As Double
            Ang = Reinf.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Dim segmentA, segmentB As Integer
            segmentA = -1 : segmentB = -1
            Dim crossX, crossZ As Double
            Dim slope As Double = Tan(Ang)
            ' A near-vertical angle makes Tan very large, so the crossing search gets a very steep
            ' slope. The two segment indices are outputs of the search and are not used
            ' afterwards.
            If StageArrayUtils.Find_Line_SurfaceIntersection(Reinf.HeadX, Reinf.HeadZ, slope, crossX, crossZ, surfaceXs, surfaceZs, BinaryResources.GetInt(0) <> 0, segmentA, segmentB) Then
                ' Only HeadX and HeadZ change here. The end point and Lfree are left as they were.
                Reinf.HeadX = crossX + Lfix * Cos(Ang)
                Reinf.HeadZ = crossZ + Lfix * Sin(Ang)
            End If
        End Sub
        ''' <summary>
        ''' Appends a copy of each source item, from a resource start index onward, to
        ''' ReinforcementGroup1. Each copy is created with placeholder arguments, filled by Copy,
        ''' and then renamed.
        ''' </summary>
        Public Sub AddSoilReiforcementGroup(ByRef ReinforcementGroup1 As List(Of SoilReinforcement), ByRef ReinforcementGroup As List(Of SoilReinforcement), ByRef Stage As Integer)
            For l As Integer = BinaryResources.GetInt(1) To ReinforcementGroup.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' The placeholder constructor arguments are overwritten by Copy on the next lines,
                ' except for what Copy does not set.
                ReinforcementGroup1.Add(New SoilReinforcement(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), BinaryResources.GetInt(1), BinaryResources.GetInt(1), Stage))
                Dim newIndex As Integer = ReinforcementGroup1.Count - BinaryResources.GetInt(0)
                ' The source item is copied into the newly added item, which is the last element
                ' of ReinforcementGroup1.
                Copy(ReinforcementGroup(l), ReinforcementGroup1(newIndex))
                ' The name is a decoded prefix plus the item's list index plus a resource offset.
                ' This replaces the name copied from the source.
                ReinforcementGroup1(newIndex).Name = TextDecoder.Decode("", 61213) & (newIndex + BinaryResources.GetInt(0))
            Next
        End Sub
        ''' <summary>
        ''' Fills ReinforcementGroup, clearing it first, with reinforcements placed from the top of
        ''' the Z band downward. At each level a line from X_Surface is intersected with the stage's
        ''' ground surface. A reinforcement then runs Length from that point along the chosen angle.
        ''' Nothing is generated when the top of the band lies below the bottom.
        ''' </summary>
        Public Sub GenerateSoilReinforcementGroup(ByRef SF As SummaryTableBuilder.DesignSection, ByRef ReinforcementGroup As List(Of SoilReinforcement), ByRef Stage As Integer, ByRef X_From As Double, ByRef Z_From As Double, ByRef X_To As Double, ByRef Z_To As Double, ByRef SpacingX As Double, ByRef SpacingZ As Double, Optional ByVal ReinforcementType As Integer = 0, Optional ByVal Lfix As Double = -1, Optional ByRef MaterialIndex As Integer = -1)
            Dim SurfaceX() As Double, SurfaceZ() As Double
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(Stage, SF, SurfaceX, SurfaceZ, BinaryResources.GetInt(0) <> 0)
            Dim SlopeX_From, SlopeX_To, Offset, X_Surface, Ang, AngRad As Double
            Dim ItemIndex As Integer
            ' The offset pulls the band in from its limits. Its value depends on the unit system.
            Offset = BinaryResources.GetDouble(5)
            ItemIndex = -1
            If SF.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then Offset = BinaryResources.GetDouble(9)
            ' SlopeX_From and SlopeX_To hold Z levels despite their names: the top of the band
            ' minus the offset, and the bottom plus a resource multiple of it.
            SlopeX_From = Math.Max(Z_From, Z_To) - Offset
            SlopeX_To = Math.Min(Z_From, Z_To) + Offset * BinaryResources.GetDouble(234)
            ' The default length is proportional to the band height, rounded, and kept above a
            ' minimum that depends on the unit system. For example, Z_From=3 and Z_To=9 give a
            ' height of 6, which is then multiplied by the resource factor.
            Dim Length As Double = Math.Round((Math.Max(Z_From, Z_To) - Math.Min(Z_From, Z_To)) * BinaryResources.GetDouble(155), BinaryResources.GetInt(1))
            If SF.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then
                Length = Math.Max(Length, BinaryResources.GetDouble(95))
            Else
                Length = Math.Max(Length, BinaryResources.GetDouble(15))
            End If
            ' A positive Lfix overrides the computed length. Left at its default of -1, it keeps
            ' the computed length.
            If Lfix > BinaryResources.GetDouble(8) Then Length = Lfix
            Dim ReverseSearch As Boolean = BinaryResources.GetInt(0) <> 0
            ' The horizontal order of X_From and X_To sets the start X, the angle and which way
            ' the surface is searched. The other order uses X_To, the alternative angle and a
            ' reversed search.
            If X_From < X_To Then
                X_Surface = X_From
                Ang = BinaryResources.GetDouble(8)
            Else
                X_Surface = X_To
                Ang = BinaryResources.GetDouble(90)
                ReverseSearch = BinaryResources.GetInt(1) <> 0
            End If
            ' Generation continues only when the top level is at or above the bottom level.
            If Not (SlopeX_From < SlopeX_To) Then
                SlopeX_From = Math.Round(SlopeX_From, BinaryResources.GetInt(3))
                SlopeX_To = Math.Round(SlopeX_To, BinaryResources.GetInt(3))
                Dim StageCount As Integer = SF.GetNumberOfStages
                AngRad = Ang * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                ' Any existing items are removed, so the list ends up holding only the new group.
                ReinforcementGroup.Clear()
                Dim X1, Z1 As Double, ZLevel, EndX As Double
                Dim StepZ As Double = -SpacingZ
                Dim flag As Boolean
                ' flag records which side of a resource threshold StepZ falls on. It decides
                ' whether the loop runs while ZLevel is above SlopeX_To or while it is below.
                flag = If(Not (StepZ >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)
                ZLevel = SlopeX_From
                ' The loop walks ZLevel from the top by StepZ. If SpacingZ is zero, ZLevel never
                ' changes and the loop never ends.
                Do While If(flag, If(Not (ZLevel <= SlopeX_To), 1, 0) = BinaryResources.GetInt(1), If(Not (ZLevel >= SlopeX_To), 1, 0) = BinaryResources.GetInt(1))
                    ' A horizontal line at ZLevel is intersected with the surface. Levels with no
                    ' crossing add nothing, but the walk still moves on.
                    If StageArrayUtils.Find_Line_SurfaceIntersection(X_Surface, ZLevel, BinaryResources.GetDouble(8), X1, Z1, SurfaceX, SurfaceZ, ReverseSearch) Then
                        ItemIndex += BinaryResources.GetInt(0)
                        ' The end point lies Length back from the surface point along the angle.
                        ' The surface point becomes both the head and the first point.
                        EndX = X1 - Length * Cos(AngRad)
                        Dim EndZ As Double = Z1 - Length * Sin(AngRad)
                        ' The constructor receives the stage count, the stage, the head, the end,
                        ' two resource defaults and the unit system. The properties set after it
                        ' override what it would otherwise hold.
                        ReinforcementGroup.Add(New SoilReinforcement(StageCount, Stage, X1, Z1, EndX, EndZ, BinaryResources.GetInt(1), BinaryResources.GetInt(1), SF.ProjectInfo.UnitSystem))
                        ' The index is taken again from the list count, so it always points at the
                        ' item just added, whatever ItemIndex was before.
                        ItemIndex = ReinforcementGroup.Count - BinaryResources.GetInt(0)
                        ReinforcementGroup(ItemIndex).FirstPointX = X1
                        ReinforcementGroup(ItemIndex).FirstPointZ = Z1
                        ReinforcementGroup(ItemIndex).Lfix = Length
                        ReinforcementGroup(ItemIndex).Angle = Ang
                        ReinforcementGroup(ItemIndex).Spacing = SpacingX
                        ' The item is marked active in the generating stage only. Other stages
                        ' keep whatever the constructor set.
                        ReinforcementGroup(ItemIndex).IsActive(Stage) = BinaryResources.GetInt(0) <> 0
                        ReinforcementGroup(ItemIndex).Name = TextDecoder.Decode("", 62738) & CStr(ItemIndex)
                        ' Type and Index are overwritten only when the optional arguments are at
                        ' or above a resource threshold. The defaults leave the constructor values
                        ' in place.
                        If ReinforcementType >= BinaryResources.GetInt(1) Then ReinforcementGroup(ItemIndex).Type = ReinforcementType
                        If MaterialIndex >= BinaryResources.GetInt(1) Then ReinforcementGroup(ItemIndex).Index = MaterialIndex
                    End If
                    ZLevel = ZLevel + StepZ
                Loop
            End If
        End Sub
        ''' <summary>
        ''' Same as GenerateSoilReinforcementGroup, but levels are walked upward from the bottom.
        ''' Here the bottom of the band is not offset. The X comparison is reversed, and a different
        ''' decoded name prefix is used.
        ''' </summary>
        Public Sub GenerateSoilReinforcementGroupFromBottom(ByRef SF As SummaryTableBuilder.DesignSection, ByRef ReinforcementGroup As List(Of SoilReinforcement), ByRef Stage As Integer, ByRef X_From As Double, ByRef Z_From As Double, ByRef X_To As Double, ByRef Z_To As Double, ByRef SpacingX As Double, ByRef SpacingZ As Double, Optional ByVal ReinforcementType As Integer = 0, Optional ByVal Lfix As Double = -1, Optional ByRef MaterialIndex As Integer = -1)
            Dim SurfaceX() As Double, SurfaceZ() As Double
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(Stage, SF, SurfaceX, SurfaceZ, BinaryResources.GetInt(0) <> 0)
            Dim SlopeX_From, SlopeX_To, Offset, X_Surface, Ang, AngRad As Double
            Dim ItemIndex As Integer
            Offset = BinaryResources.GetDouble(5)
            ItemIndex = -1
            If SF.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then Offset = BinaryResources.GetDouble(9)
            SlopeX_From = Math.Max(Z_From, Z_To) - Offset
            ' The bottom level is Min(Z_From, Z_To) with no offset, so the lowest row can sit at
            ' the band's lower limit.
            SlopeX_To = Math.Min(Z_From, Z_To)
            Dim Length As Double = Math.Round((Math.Max(Z_From, Z_To) - Math.Min(Z_From, Z_To)) * BinaryResources.GetDouble(155), BinaryResources.GetInt(1))
            If SF.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then
                Length = Math.Max(Length, BinaryResources.GetDouble(95))
            Else
                Length = Math.Max(Length, BinaryResources.GetDouble(15))
            End If
            If Lfix > BinaryResources.GetDouble(8) Then Length = Lfix
            Dim ReverseSearch As Boolean = BinaryResources.GetInt(0) <> 0
            ' This X test is the opposite of the top-down version: X_From >= X_To selects X_From
            ' and a reversed search.
            If X_From >= X_To Then
                X_Surface = X_From
                Ang = BinaryResources.GetDouble(8)
                ReverseSearch = BinaryResources.GetInt(1) <> 0
            Else
                X_Surface = X_To
                Ang = BinaryResources.GetDouble(90)
                ReverseSearch = BinaryResources.GetInt(0) <> 0
            End If
            If Not (SlopeX_From < SlopeX_To) Then
                SlopeX_From = Math.Round(SlopeX_From, BinaryResources.GetInt(3))
                SlopeX_To = Math.Round(SlopeX_To, BinaryResources.GetInt(3))
                Dim StageCount As Integer = SF.GetNumberOfStages
                AngRad = Ang * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                ReinforcementGroup.Clear()
                Dim X1, Z1 As Double, ZLevel, EndX As Double
                ' The positive step moves ZLevel upward, starting from SlopeX_To and stopping once
                ' it passes SlopeX_From.
                Dim StepZ As Double = SpacingZ
                Dim flag As Boolean
                flag = If(Not (StepZ >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)
                ' The walk starts at the lower level. The guard above still requires SlopeX_From
                ' >= SlopeX_To.
                ZLevel = SlopeX_To
                ' flag chooses the stopping comparison against SlopeX_From, in the same way as the
                ' top-down loop.
                Do While If(flag, If(Not (ZLevel <= SlopeX_From), 1, 0) = BinaryResources.GetInt(1), If(Not (ZLevel >= SlopeX_From), 1, 0) = BinaryResources.GetInt(1))
                    If StageArrayUtils.Find_Line_SurfaceIntersection(X_Surface, ZLevel, BinaryResources.GetDouble(8), X1, Z1, SurfaceX, SurfaceZ, ReverseSearch) Then
                        ItemIndex += BinaryResources.GetInt(0)
                        EndX = X1 - Length * Cos(AngRad)
                        Dim EndZ As Double = Z1 - Length * Sin(AngRad)
                        ReinforcementGroup.Add(New SoilReinforcement(StageCount, Stage, X1, Z1, EndX, EndZ, BinaryResources.GetInt(1), BinaryResources.GetInt(1), SF.ProjectInfo.UnitSystem))
                        ItemIndex = ReinforcementGroup.Count - BinaryResources.GetInt(0)
                        ReinforcementGroup(ItemIndex).FirstPointX = X1
                        ReinforcementGroup(ItemIndex).FirstPointZ = Z1
                        ReinforcementGroup(ItemIndex).Lfix = Length
                        ReinforcementGroup(ItemIndex).Angle = Ang
                        ReinforcementGroup(ItemIndex).Spacing = SpacingX
                        ReinforcementGroup(ItemIndex).IsActive(Stage) = BinaryResources.GetInt(0) <> 0
                        ' Items get a different decoded prefix from the top-down generator,
                        ' followed by their list index.
                        ReinforcementGroup(ItemIndex).Name = TextDecoder.Decode("", 60050) & CStr(ItemIndex)
                        If ReinforcementType >= BinaryResources.GetInt(1) Then ReinforcementGroup(ItemIndex).Type = ReinforcementType
                        If MaterialIndex >= BinaryResources.GetInt(1) Then ReinforcementGroup(ItemIndex).Index = MaterialIndex
                    End If
                    ZLevel = ZLevel + StepZ
                Loop
            End If
        End Sub
        ''' <summary>
        ''' Builds the node coordinates: Forces holds X and NodeZ holds Z. It sets the head, the
        ''' free-length point, the end point, and evenly spaced nodes along Lfix between them. The
        ''' stage results are then reset to match the new node count.
        ''' </summary>
        Public Sub SetSoilReinfElements(ByVal Stage As Integer, ByRef PilingElementsSoilReinf As Integer, ByRef ElementSpacing As Double)
            ' Converting Lfree / ElementSpacing to Integer rounds it. A zero ElementSpacing gives
            ' an infinite or NaN quotient, and the conversion then throws OverflowException.
            Dim k As Integer = Lfree / ElementSpacing
            ' The node count is raised to at least PilingElementsSoilReinf, increased by a
            ' resource step, and then raised to at least a resource minimum.
            k = Math.Max(k, PilingElementsSoilReinf)
            k += BinaryResources.GetInt(0)
            k = Math.Max(k, BinaryResources.GetInt(15))
            ' Both arrays are reallocated without Preserve, so earlier node coordinates are
            ' discarded.
            ReDim Forces(k + BinaryResources.GetInt(0) - 1) : ReDim NodeZ(k + BinaryResources.GetInt(0) - 1)
            FirstPointX = HeadX - Lfree * Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            FirstPointZ = HeadZ - Lfree * Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            ' The fixed slots are set here: one for the head, and two resource indices for the
            ' first point where the free length ends. The last slot, k, takes the end point.
            Forces(BinaryResources.GetInt(1)) = HeadX : NodeZ(BinaryResources.GetInt(1)) = HeadZ
            Forces(BinaryResources.GetInt(0)) = FirstPointX : NodeZ(BinaryResources.GetInt(0)) = FirstPointZ
            Forces(BinaryResources.GetInt(3)) = FirstPointX : NodeZ(BinaryResources.GetInt(3)) = FirstPointZ
            ' The last node is set directly to EndPointX/EndPointZ. It may differ from where the
            ' interpolated nodes would end if EndPoint is not Lfix from the first point.
            Forces(k) = EndPointX : NodeZ(k) = EndPointZ
            Dim PY, PZ As Double
            ' PY and PZ are the per-node steps that walk back from the first point along the
            ' angle. Lfix is divided by k minus a resource offset.
            PY = (-Lfix / (k - BinaryResources.GetInt(3)) * Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
            PZ = (-Lfix / (k - BinaryResources.GetInt(3)) * Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
            ' The nodes between the start index and k-1 are placed at FirstPoint + step * (l -
            ' offset), so they run evenly from the first point toward the end.
            For l As Integer = BinaryResources.GetInt(2) To k - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Forces(l) = FirstPointX + PY * (l - BinaryResources.GetInt(3)) : NodeZ(l) = FirstPointZ + PZ * (l - BinaryResources.GetInt(3))
            Next
            ' The skin-element results are resized for k, and the stage results are reset, so
            ' older results are not read against the new nodes.
            ResetSkinElementResults(Stage, k)
            ResetResults(Stage)
        End Sub
    End Class
End Module
