Partial Module StrutModel
    Partial Public Class Strut

        ''' <summary>
        ''' Draws one strut in elevation or plan. It fills and outlines an outer rectangle of depth
        ''' H running from the start point (x0,y0) for lengthScale units toward the sign of
        ''' direction. It draws a dashed inner rectangle inset by the flange or plate thickness,
        ''' then adds connector plates at each end that uses one. For example, x0=0, y0=0, H=10,
        ''' Span=1, direction=-1 and lengthScale=20 give the corners (0,5), (0,-5), (-20,-5) and
        ''' (-20,5) before rotation.
        ''' </summary>
        Public Sub DrawStrutSection(ByRef gr As Graphics, ByRef x0 As Double, ByRef y0 As Double, ByRef lengthScale As Double, ByRef direction As Integer, ByRef angle As Double, ByRef graph As GraphDrawing2.GraphSettings, ByRef offsetX As Integer, ByRef offsetY As Integer, ByRef outlinePen As Pen,
                                    ByRef fillBrush As Brush, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef planView As Boolean,
                           ByRef hitPath As Drawing2D.GraphicsPath)
            ' One path is reused for both rectangles and is reset between them, so the inner
            ' outline never joins the outer filled shape.
            Dim path As New Drawing2D.GraphicsPath

            Dim xx(3) As Double, yy(3) As Double
            Dim ar(3) As PointF
            ' The section depth is used by default; in plan view a Type 2 section shows its flange
            ' width bf instead.
            Dim H As Double = MainStrutSection.BeamData.D
            If planView = True Then
                If MainStrutSection.BeamData.Type = 2 Then
                    H = MainStrutSection.BeamData.bf
                End If
            End If
            ' The corners run start-top, start-bottom, far-bottom, far-top, so AddPolygon closes
            ' the rectangle from corner 3 back to corner 0.
            xx(0) = x0
            yy(0) = y0 + H / 2 * units.Span
            xx(1) = x0
            yy(1) = y0 - H / 2 * units.Span
            xx(2) = x0 + direction * lengthScale
            yy(2) = yy(1)
            xx(3) = xx(2)
            yy(3) = yy(0)
            ' Rotation is about the start point, so the strut pivots on (x0,y0) and the start
            ' stays fixed on screen.
            If angle <> 0 Then Rotate_CoordinatesMult(xx, yy, x0, y0, angle)
            For ip As Integer = 0 To ar.GetUpperBound(0)
                ' World to screen mapping: X is shifted by Xmin, while Y is measured down from
                ' Ymax because screen Y grows downward.
                ar(ip).X = offsetX + (xx(ip) - graph.Xmin) * graph.XScale
                ar(ip).Y = offsetY + (graph.Ymax - yy(ip)) * graph.YScale
            Next
            path.AddPolygon(ar)
            ' Only the outer rectangle joins hitPath, so hit testing covers the whole solid
            ' outline and not the dashed inner lines.
            hitPath.AddPath(path, 1)
            gr.FillPath(fillBrush, path)
            gr.DrawPath(outlinePen, path)
            path.Reset()

            ' Inset thickness is tP, or tf for a Type 2 section; with H=10 and tf=1 the inner
            ' edges sit at y0±4 before scaling.
            Dim tf As Double = MainStrutSection.BeamData.tP
            If MainStrutSection.BeamData.Type = 2 Then
                tf = MainStrutSection.BeamData.tf
            End If
            xx(0) = x0
            yy(0) = y0 + (H / 2 - tf) * units.Span
            xx(1) = x0
            yy(1) = y0 - (H / 2 - tf) * units.Span
            xx(2) = x0 + direction * lengthScale
            yy(2) = yy(1)
            xx(3) = xx(2)
            yy(3) = yy(0)
            If angle <> 0 Then Rotate_CoordinatesMult(xx, yy, x0, y0, angle)
            For ip As Integer = 0 To ar.GetUpperBound(0)
                ar(ip).X = offsetX + (xx(ip) - graph.Xmin) * graph.XScale
                ar(ip).Y = offsetY + (graph.Ymax - yy(ip)) * graph.YScale
            Next
            path.AddPolygon(ar)
            ' The inner rectangle is only stroked, never filled, so the outer fill stays visible
            ' behind the dashes.
            Dim hiddenPen As New Pen(outlinePen.Color)
            hiddenPen.DashStyle = Drawing2D.DashStyle.Dash
            gr.DrawPath(hiddenPen, path)

            ' The start plate shares the strut's origin and angle, so it sits flush at the pivot
            ' point.
            If StartStrutPlate.UsePlate = True Then
                DrawStrutConnector(gr, x0, y0, StartStrutPlate, graph, offsetX, offsetY, units, planView, direction, angle, hitPath, outlinePen, fillBrush, H, 0)
            End If
            If EndStrutPlate.UsePlate = True Then
                ' These hold the x and y of the midpoint of the rotated far edge. Both rectangles
                ' are centred on the strut axis, so this is the far end on the axis, and angle+180
                ' turns the end plate to face back along the strut.
                Dim localCenterLoc As Double = 0.5 * (xx(2) + xx(3))
                Dim globalCenterLoc As Double = 0.5 * (yy(2) + yy(3))
                DrawStrutConnector(gr, localCenterLoc, globalCenterLoc, EndStrutPlate, graph, offsetX, offsetY, units, planView, direction, angle + 180, hitPath, outlinePen, fillBrush, H, 0)
            End If
        End Sub
        ''' <summary>
        ''' Draws a connector plate as a rectangle PlateDepth tall, or PlateWidth in plan view for
        ''' shape type 2. It is Tplate thick along direction, rotated about (x0,y0), filled,
        ''' outlined and added to hitPath, and its stiffeners are drawn on top when present.
        ''' </summary>
        Public Sub DrawStrutConnector(ByRef gr As Graphics, ByRef x0 As Double, ByRef y0 As Double, ByRef plate As StrutPlate, ByRef graph As GraphDrawing2.GraphSettings,
                           ByRef offsetX As Integer, ByRef offsetY As Integer, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef planView As Boolean,
                           ByRef direction As Double, ByRef angle As Double, ByRef hitPath As Drawing2D.GraphicsPath, ByRef outlinePen As Pen, ByRef fillBrush As Brush, ByRef memberDepth As Double, ByVal stiffenerAngle As Double)

            Dim x(3) As Double, y(3) As Double
            Dim ar(3) As PointF
            Dim tf As Double = plate.PlateDepth
            If plate.ShapeType = 2 Then
                If planView = True Then
                    tf = plate.PlateWidth
                End If
            End If
            x(0) = x0
            y(0) = y0 + tf / 2 * units.Span
            x(1) = x0
            y(1) = y0 - tf / 2 * units.Span
            ' With direction=1, Tplate=1 and Span=1, the plate spans x0 to x0+1 before rotation;
            ' direction=-1 puts it on the other side.
            x(2) = x0 + direction * plate.Tplate * units.Span
            y(2) = y(1)
            x(3) = x(2)
            y(3) = y(0)
            If angle <> 0 Then Rotate_CoordinatesMult(x, y, x0, y0, angle)
            SummaryTableBuilder.GenPointsF(ar, x, y, offsetX, offsetY, graph)
            Dim GP As New Drawing2D.GraphicsPath
            GP.AddPolygon(ar)
            gr.FillPath(fillBrush, GP)
            gr.DrawPath(outlinePen, GP)
            hitPath.AddPath(GP, 1)

            ' A plate of zero height gets no stiffeners even when HasStiffeners is set.
            If plate.HasStiffeners = True And tf > 0 Then
                DrawStiffenerPlatesOnMember(gr, x0, y0, plate, graph, angle, memberDepth, offsetX, offsetY, units, outlinePen, fillBrush, hitPath, stiffenerAngle, direction)
            End If

        End Sub
        ''' <summary>
        ''' Places stiffeners at x0+Tplate*Span along the member depth. Points 0 and 3 sit at the
        ''' top and bottom faces (±memberDepth/2) and points 1 and 2 near the centre. The side
        ''' values +1,+1,-1,-1 make the upper pair grow upward and the lower pair grow downward, and
        ''' only the inner pair is drawn tapered.
        ''' </summary>
        Sub DrawStiffenerPlatesOnMember(ByRef gr As Graphics, ByRef x0 As Double, ByRef y0 As Double, ByRef cn As StrutPlate, ByRef graph As GraphDrawing2.GraphSettings, ByRef angle As Double, ByRef memberDepth As Double, ByRef offsetX As Integer, ByRef offsetY As Integer, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef outlinePen As Pen, ByRef fillBrush As Brush, ByRef hitPath As Drawing2D.GraphicsPath, ByRef stiffenerAngle As Double, ByRef direction As Double)

            Dim xx(3) As Double, yy(3) As Double
            Dim ar(3) As Integer
            Dim b1(3) As Boolean
            Dim sp(3) As Double

            xx(0) = x0 + cn.Tplate * units.Span
            xx(1) = xx(0)
            xx(2) = xx(0)
            xx(3) = xx(0)
            yy(0) = y0 + memberDepth / 2 * units.Span
            yy(1) = y0 + cn.Tplate / 2 * units.Span
            yy(2) = yy(1)
            yy(3) = y0 - memberDepth / 2 * units.Span
            ar(0) = 1
            ar(1) = 1
            ar(2) = -1
            ar(3) = -1
            b1(1) = True
            b1(2) = True

            ' Nstiff/2 is floating division, so this holds for any Nstiff above 2: Nstiff=4 gives
            ' 2>1 and moves the inner pair to the quarter points ±memberDepth/4, while Nstiff=2
            ' gives 1 and keeps them near the centre.
            If cn.Nstiff / 2 > 1 Then
                yy(1) = y0 + memberDepth / 4 * units.Span
                yy(2) = y0 - memberDepth / 4 * units.Span
            End If
            ' All points rotate about the plate location (x0,y0), matching the rotation used for
            ' the plate itself.
            If angle <> 0 Then Rotate_CoordinatesMult(xx, yy, x0, y0, angle)
            If cn.Nstiff / 2 > 1 Then

                ' Outer stiffeners take the full stiffenerAngle and the quarter-point ones a
                ' quarter of it; with 0.4 this gives 0.4, 0.1, 0.1, 0.4.
                sp(0) = stiffenerAngle
                sp(1) = stiffenerAngle * 0.25
                sp(2) = stiffenerAngle * 0.25
                sp(3) = stiffenerAngle

                For idx As Integer = 0 To 3
                    DrawStiffenerPlateOnStrut(gr, xx(idx), yy(idx), cn, graph, offsetX, offsetY, units, b1(idx),
                                                     1, angle, hitPath, outlinePen, fillBrush, ar(idx), sp(idx))
                Next

            Else
                ' With two or fewer stiffeners three are drawn: untapered ones at the top and
                ' bottom faces using stiffenerAngle, and one tapered one near the centre with
                ' angle 0; point 2 is not drawn.
                DrawStiffenerPlateOnStrut(gr, xx(0), yy(0), cn, graph, offsetX, offsetY, units, False,
                                                 1, angle, hitPath, outlinePen, fillBrush, ar(0), stiffenerAngle)
                DrawStiffenerPlateOnStrut(gr, xx(1), yy(1), cn, graph, offsetX, offsetY, units, True,
                                                 1, angle, hitPath, outlinePen, fillBrush, ar(1), 0)
                DrawStiffenerPlateOnStrut(gr, xx(3), yy(3), cn, graph, offsetX, offsetY, units, False,
                                                 1, angle, hitPath, outlinePen, fillBrush, ar(3), stiffenerAngle)
            End If

        End Sub
        ''' <summary>
        ''' Draws one stiffener as a quadrilateral that starts at base (x0,y0) and extends along +x
        ''' before rotation, with side (+1 or -1) choosing whether it grows up or down. Math.Tan
        ''' treats stiffenerAngle as radians. Untapered with angle 0, t1=4, LstTop=2,
        ''' BottomLength=6, side=1 and Span=1, the corners are (0,4), (2,4), (6,0) and (0,0).
        ''' </summary>
        Sub DrawStiffenerPlateOnStrut(ByRef gr As Graphics, ByRef x0 As Double, ByRef y0 As Double, ByRef cn As StrutPlate, ByRef graph As GraphDrawing2.GraphSettings, ByRef offsetX As Integer, ByRef offsetY As Integer, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef isTapered As Boolean, ByRef lineScale As Double, ByRef angle As Double, ByRef hitPath As Drawing2D.GraphicsPath, ByRef outlinePen As Pen, ByRef fillBrush As Brush, ByRef side As Double, ByRef stiffenerAngle As Double)

            Dim x(3) As Double, y(3) As Double
            Dim ar(3) As PointF
            Dim t1 As Double = cn.Dstiff1
            If isTapered = True Then
                t1 = cn.tStiff
            End If
            'Outside perimeter
            x(0) = x0
            ' The thickness offset is Dstiff1 for an untapered stiffener, or tStiff for a tapered
            ' one.
            y(0) = y0 + side * t1 * units.Span
            x(1) = x0 + cn.LstTop * units.Span
            If isTapered = True Then
                ' A tapered stiffener runs its top edge the full BottomLength, giving a strip of
                ' constant thickness t1.
                x(1) = x0 + cn.BottomLength * units.Span
            End If
            y(1) = y(0)
            If isTapered = True Then
                ' The top corner rises by the edge length times Tan(stiffenerAngle), so the
                ' tapered strip tilts while keeping its thickness; with angle 0 it is a plain
                ' rectangle.
                y(1) = y0 + side * (t1 * units.Span + (x(1) - x(0)) * Math.Tan(stiffenerAngle))
            End If
            x(2) = x0 + cn.BottomLength * units.Span
            ' The far lower corner offset uses the horizontal extent of point 1, not of point 2.
            y(2) = y0 + side * (x(1) - x(0)) * Math.Tan(stiffenerAngle)
            x(3) = x0
            y(3) = y0
            If angle <> 0 Then Rotate_CoordinatesMult(x, y, x0, y0, angle)
            SummaryTableBuilder.GenPointsF(ar, x, y, offsetX, offsetY, graph)
            Dim GP As New Drawing2D.GraphicsPath
            GP.AddPolygon(ar)
            gr.FillPath(fillBrush, GP)
            gr.DrawPath(outlinePen, GP)
            hitPath.AddPath(GP, 1)

            ' The extra mark is drawn only for a tapered stiffener that is more than 2 screen
            ' units thick and whose LstTop lies strictly between 0 and BottomLength.
            If isTapered = True And cn.tStiff * graph.YScale > 2 AndAlso (cn.LstTop < cn.BottomLength And cn.LstTop > 0) Then
                'Draw small line at the base of the stiffener if ok
                x(0) = x0
                y(0) = y0 + side * t1 * units.Span
                x(1) = x0 + cn.LstTop * units.Span
                y(1) = y(0)
                x(2) = x0 + cn.LstTop * units.Span
                y(2) = y0 + side * (t1 * units.Span + (x(1) - x(0)) * Math.Sin(stiffenerAngle))
                x(3) = x0
                y(3) = y0 + side * ((x(1) - x(0)) * Math.Sin(stiffenerAngle))
                If angle <> 0 Then Rotate_CoordinatesMult(x, y, x0, y0, angle)
                SummaryTableBuilder.GenPointsF(ar, x, y, offsetX, offsetY, graph)
                ' Only the segment from point 1 to point 2 is stroked: a short line across the
                ' strip at x0+LstTop. It is not filled or added to hitPath.
                gr.DrawLine(outlinePen, ar(1), ar(2))
            End If
        End Sub
        ''' <summary>
        ''' Lowers the allowable force and raises the stress ratio using the strut's own rated
        ''' strength, then each matching cap profile. The original ratio and force are saved first
        ''' so each profile scales from them rather than from already adjusted values.
        ''' </summary>
        Sub CheckAgainstRatedStrengths(ByRef beamCheck As SteelBeamXml.BeamCheckData, Tension As Boolean, ByRef CheckLenghtForProfiles As Double,
                                       ByRef UseTransitionSectsIfExist As Boolean, ByRef TransitionMember4sect As BeamLoadFunctions.BeamLoad)
            Dim stressch0 As Double = beamCheck.StressCheck
            Dim pa0 As Double = beamCheck.Pa

            If HasRatedStrength = True Then
                If Tension = True Then
                    If UseTransitionSectsIfExist = True Then
                        ' With Pa=100, StressCheck=0.5 and Pall=80, the ratio becomes
                        ' 100*0.5/80=0.625; a zero or larger rating leaves it unchanged.
                        If Pall < beamCheck.Pa And Pall > 0 Then beamCheck.StressCheck = beamCheck.Pa * stressch0 / Pall
                    End If
                    ' A zero allowable takes the rating outright; otherwise the smaller of the two
                    ' is kept.
                    If beamCheck.Pa <> 0 Then beamCheck.Pa = Math.Min(beamCheck.Pa, Pall) Else beamCheck.Pa = Pall
                Else
                    If UseTransitionSectsIfExist = True Then
                        If Pyield < beamCheck.Pa And Pyield > 0 Then beamCheck.StressCheck = beamCheck.Pa * stressch0 / Pyield
                    End If
                    If beamCheck.Pa <> 0 Then beamCheck.Pa = Math.Min(beamCheck.Pa, Pyield) Else beamCheck.Pa = Pyield
                End If
            End If
            'check aganist easy to ID members
            For idx As Integer = 0 To CapProfiles.Count - 1
                ' Only start-pinned profiles apply, and IsEndPinned must equal Tension, so that
                ' flag sorts profiles into tension or compression use.
                If CapProfiles(idx).IsStartPinned = True Then
                    If Tension = CapProfiles(idx).IsEndPinned Then

                        ' Capacity is looked up at the check length; a failed lookup yields 0,
                        ' which lands in the 99999 branch below.
                        Dim Pn As Double = ReturnCapacityForLength(CapProfiles(idx), CheckLenghtForProfiles)
                        If Pn > 0 Then
                            'possibly dont need to fail here if fails with shape
                            If pa0 > 0 Then
                                'need to check if transion sectiona are used or main shape used 
                                beamCheck.StressCheck = Math.Min(beamCheck.StressCheck, stressch0 * pa0 / Pn)
                                ' With stressch0=0.5, pa0=100 and Pn=50, the candidate ratio is
                                ' 1.0, but Min keeps the lower of it and the current value.
                                beamCheck.Pa = Math.Min(beamCheck.Pa, Pn)
                                'check transitiom section
                                Dim sc As Double = TransitionMember4sect.AxialForce / Pn
                                ' The transition member's axial force over the profile capacity
                                ' overrides both values when it gives the higher ratio.
                                If sc > beamCheck.StressCheck Then
                                    beamCheck.StressCheck = sc
                                    beamCheck.Pa = Pn
                                End If
                            Else
                                'check transitiom section
                                Dim sc As Double = TransitionMember4sect.AxialForce / Pn
                                If sc > beamCheck.StressCheck Then
                                    beamCheck.StressCheck = sc
                                    beamCheck.Pa = Pn
                                End If
                            End If

                        Else
                            'capacity was 0
                            beamCheck.StressCheck = 99999
                        End If
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Since stiffness is E*A/L, the area is K*L/E: the area a single bar of this length and
        ''' modulus EA needs to match the combined stiffness. For example, K=1000, L=10 and EA=200
        ''' give 50.
        ''' </summary>
        Function ReturnEquivalenArea(ByRef ElementLength As Double, ByRef EA As Double) As Double
            Dim eq_Stiff As Double = ReturnEquivalentStiffness(ElementLength, EA)
            Return eq_Stiff * ElementLength / EA
        End Function
        ''' <summary>
        ''' A double member doubles the steel area. With a jack the steel part and the hydraulic
        ''' part act as springs in series; JackType 1 gives the steel part the full length and the
        ''' jack the modulus EA instead of Efluid.
        ''' </summary>
        Function ReturnEquivalentStiffness(ByRef ElementLength As Double, ByRef EA As Double) As Double
            Dim nBars As Integer = 1
            If MainStrutSection.IsDoubleMember = True Then nBars = 2
            If UseJack = True Then
                Dim Lb As Double = ElementLength - Me.Lhydraulics
                Dim Eb As Double = Efluid
                If JackType = 1 Then
                    Lb = ElementLength
                    Eb = EA
                End If
                Dim Ks As Double = ElementStiffness(Lb, MainStrutSection.BeamData.A * nBars, EA)
                ' At least one hydraulic unit is always counted, so a zero or negative unit count
                ' still gives a nonzero jack area.
                Dim iBars As Integer = Math.Max(NumberOfHydraulicUnits, 1)
                Dim Kb As Double = ElementStiffness(Lhydraulics, Ahydraulics * iBars, Eb)
                'now we need to take series stiffness
                Return EquivStiffnessTwoSprings(Ks, Kb)
            Else
                Return ElementStiffness(ElementLength, MainStrutSection.BeamData.A * nBars, EA)
            End If
        End Function
        ''' <summary>
        ''' A zero length divides a Double by zero, giving Infinity rather than an exception.
        ''' </summary>
        Private Function ElementStiffness(ByRef L As Double, ByRef Atotal As Double, ByRef E As Double) As Double
            'L = bar Length
            'Atotal = bar Area
            'E = bar E
            Return E * Atotal / L
        End Function

        Private Function EquivStiffnessTwoSprings(ByRef ks As Double, ByRef kb As Double) As Double
            ' Series springs: Ks=Kb=100 gives 50. If either stiffness is 0, 1/0 is Infinity and
            ' the result is 0.
            Return 1 / (1 / ks + 1 / kb)
        End Function
        ''' <summary>
        ''' The new transition is filled with defaults before it joins the list.
        ''' </summary>
        Sub AddNewTransition(ByRef Transitions As List(Of StrutTransition), ByRef un As ProjectInfoHelper.ProjectInfo2)
            Dim z As New StrutTransition
            ResetTransition(z, un)
            Transitions.Add(z)
        End Sub

        ''' <summary>
        ''' Default length is 5, or 25/0.3048 (about 82.02) when UnitSystem is above 1; thickness is
        ''' 0.5 or 17.272, times Scale. Length itself is not multiplied by Scale, while the depths
        ''' are: with defL=5 each depth is 0.625*Scale rounded to Alignment digits.
        ''' </summary>
        Sub ResetTransition(ByRef z As StrutTransition, ByRef un As ProjectInfoHelper.ProjectInfo2)
            Dim defL As Double = 60 / 12
            Dim tdefault As Double = 0.5
            If un.UnitSystem > 1 Then
                defL = 25 / 0.3048
                tdefault = 0.68 * 25.4
            End If
            tdefault = tdefault * un.Scale
            z.Nitems = 1
            z.Length = defL
            z.Dstart = Math.Round(defL * 0.125 * un.Scale, un.Alignment)
            z.Dend = Math.Round(defL * 0.125 * un.Scale, un.Alignment)
            z.ShapeType = 1
            z.Bend = z.Dstart
            z.Bstart = z.Dstart
            ' Each connection flange is the matching depth plus 2.5 default thicknesses.
            z.ConnectionFlangeEnd = z.Dend + 5 / 2 * tdefault
            z.ConnectionFlangeStart = z.Dstart + 5 / 2 * tdefault
            z.tFlanges = Math.Round(tdefault * 0.25, un.Alignment)
            z.WebThickness = z.tFlanges
        End Sub

        ''' <summary>
        ''' Adds a two-point profile with constant capacity from length 0 to the default length.
        ''' Both pinned flags are False, so CheckAgainstRatedStrengths ignores it until
        ''' IsStartPinned is set. With two existing profiles the name is "Type3".
        ''' </summary>
        Public Sub AddNewCapProfile(ByRef un As ProjectInfoHelper.ProjectInfo2)
            Dim cap As Double = Math.Round(MainStrutSection.BeamData.A * FySteel * 0.9 * 0.25 * un.Ratio, un.Style)
            Dim z As New CapProfile
            Dim len As Integer = CapProfiles.Count + 1
            z.Name = "Type" & len
            z.IsEndPinned = False
            z.IsStartPinned = False

            ' ReDim Preserve works on a Nothing array too, leaving each array with indices 0 and
            ' 1.
            ReDim Preserve z.Pressures(1)
            ReDim Preserve z.Lengths(1)
            z.Pressures(0) = cap
            z.Pressures(1) = cap
            z.Lengths(0) = 0
            z.Lengths(1) = 60 / 12
            If un.UnitSystem > 1 Then
                z.Lengths(1) = 25 / 0.3048
            End If
            CapProfiles.Add(z)
        End Sub

        Function ReturnCapacityForLength(ByRef shape As CapProfile, ByRef CheckLength As Double) As Double
            Dim capn As Double
            Dim foundValue As Double
            ' If Find_VALatX reports no value, capn stays at its default 0, which callers treat as
            ' no capacity.
            If Find_VALatX(shape.Lengths, shape.Pressures, CheckLength, foundValue, 0) = True Then
                capn = foundValue
            End If
            Return capn
        End Function
        ''' <summary>
        ''' Collects the strut indices of the given section type from every design section into one
        ''' array. Any match triggers removal of duplicates and of entries below -1; entries of
        ''' exactly -1 stay. The loop runs backward so removals do not shift indices still to be
        ''' checked.
        ''' </summary>
        Function UsedStrutsInAllDesignSections(ByRef designSections() As SummaryTableBuilder.DesignSection, ByRef Array_UsedStrutIDS() As Integer, ByRef structType As Integer) As Boolean
            Dim len As Integer = designSections.GetUpperBound(0)
            Dim idx As Integer
            Dim something As Boolean = False
            For idx = 0 To designSections.GetUpperBound(0)
                If UsedStruts(designSections(idx), Array_UsedStrutIDS, structType) = True Then something = True
            Next
            If something = True Then
                Array_removeDuplicates(Array_UsedStrutIDS)
                For idx = Array_UsedStrutIDS.GetUpperBound(0) To 0 Step -1
                    If Array_UsedStrutIDS(idx) < -1 Then Array_RemoveItem(Array_UsedStrutIDS, idx)
                Next
            End If
            Return something
        End Function
        ''' <summary>
        ''' Appends the Index of each type 1 or type 2 support whose StrutSectionType matches,
        ''' growing the array one slot at a time. A Nothing array starts from -1, so the first match
        ''' lands at 0. Returns True only if something was appended.
        ''' </summary>
        Function UsedStruts(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Array_UsedStrutIDS() As Integer, ByVal structType As Integer) As Boolean
            Dim abc As Integer
            Dim lastIdx As Integer
            Dim found As Boolean
            If Array_UsedStrutIDS Is Nothing Then
                lastIdx = -1
            Else
                lastIdx = Array_UsedStrutIDS.GetUpperBound(0)
            End If
            If designSection.Supports2.Count = 0 Then Return False
            For abc = 0 To designSection.Supports2.Count - 1
                If designSection.Supports2(abc).Type = 1 Or designSection.Supports2(abc).Type = 2 Then
                    If designSection.Supports2(abc).StrutSectionType = structType Then
                        lastIdx += 1
                        ReDim Preserve Array_UsedStrutIDS(lastIdx)
                        Array_UsedStrutIDS(lastIdx) = designSection.Supports2(abc).Index
                        found = True
                    End If
                End If
            Next
            Return found
        End Function

        ''' <summary>
        ''' Fills PropT as an 8-row table: column 0 holds headers, column 1 the unit labels and each
        ''' later column one transition. The result reaches the caller only through PropT, which is
        ''' left Nothing when the list is empty; the function's own return value is Nothing in both
        ''' paths.
        ''' </summary>
        Function GenerateTransitionTable(ByRef Transitions As List(Of StrutTransition), ByRef PropT(,) As String,
                     ByRef un As ProjectInfoHelper.ProjectInfo2)
            Dim np = Transitions.Count
            PropT = Nothing
            If Transitions.Count = 0 Then Return Nothing
            ' Three transitions give columns 0 to 4: headers, units, then three data columns.
            ReDim PropT(7, np + 1)
            PropT(0, 0) = "#"
            PropT(1, 0) = "Item ID"
            PropT(2, 0) = "h Start{Shape}"
            PropT(3, 0) = "h End{Shape}"
            PropT(4, 0) = "t {Shape}"
            PropT(5, 0) = "bTstart{Tapered}"
            PropT(6, 0) = "bTend{Tapered}"
            PropT(7, 0) = "t {Flanges}"
            PropT(0, 1) = ""
            PropT(1, 1) = ""
            PropT(2, 1) = ""
            PropT(3, 1) = "" & un.Finish & ""
            PropT(4, 1) = "" & un.Finish & ""
            PropT(5, 1) = "" & un.Finish & ""
            PropT(6, 1) = "" & un.Finish & ""
            PropT(7, 1) = "" & un.Finish & ""
            For is1 As Integer = 0 To np - 1
                Dim ncol As Integer = is1 + 2
                ' Numbers stored in this String array are converted to text, so the first item
                ' becomes "1".
                PropT(0, ncol) = is1 + 1
                PropT(1, ncol) = Transitions(is1).ID
                PropT(3, ncol) = Math.Round(Transitions(is1).Dstart, un.Alignment)
                PropT(5, ncol) = Math.Round(Transitions(is1).Dend, un.Alignment)
                ' Only ShapeType 1 fills the B-width rows; every other type shows "---" there.
                If Transitions(is1).ShapeType = 1 Then
                    PropT(2, ncol) = "SB Box"
                    PropT(4, ncol) = Math.Round(Transitions(is1).Bstart, un.Alignment)
                    PropT(6, ncol) = Math.Round(Transitions(is1).Bend, un.Alignment)
                Else
                    PropT(2, ncol) = "Plate Girder"
                    PropT(4, ncol) = "---"
                    PropT(6, ncol) = "---"
                End If
                PropT(7, ncol) = Math.Round(Transitions(is1).WebThickness, un.Alignment)
            Next
        End Function

        ''' <summary>
        ''' Writes a named list element with a listname attribute and a totalCount child holding
        ''' FormatVersion, not the item count. Each strut is then written as a strutSection child,
        ''' and the element is closed. The writer must already be positioned where an element may
        ''' start.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef writer As Xml.XmlWriter, ByRef XMLlistname As String, ByRef infolist As List(Of Strut))
            writer.WriteStartElement(XMLlistname)
            writer.WriteAttributeString("listname", "list")
            writer.WriteElementString("totalCount", Strut.FormatVersion)
            Dim ix As Integer = -1
            For Each item As Strut In infolist
                item.WriteToXML(writer, "strutSection", ix)
            Next
            writer.WriteEndElement()
        End Sub
    End Class
End Module
