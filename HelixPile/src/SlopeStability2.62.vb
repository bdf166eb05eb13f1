' Partial class code that turns a slice's loads into the values a slope stability analysis needs,
' all working from the slice geometry fields LeftX, RightX, LeftHead, RightHead, BottomLeftY and
' BottomLevel. A staged surcharge line is clipped to the slice's top, base and side boundaries.
' Its end values are interpolated at the clipped points, scaled, and passed on to
' Surcharge_GenerateMomentsForcesXYToSlice. Other methods split the base force into left and right
' stresses, place the interslice thrust on one side and clamp it to a band of that side's height,
' and take a seismic moment about a given point.
Partial Module SlopeStability2
    Partial Public Class Slice

        ''' <summary>
        ''' Returns without adding anything when the surcharge misses the slice. Otherwise it finds
        ''' the two end points where the load crosses into the slice, gets a stage X value and a
        ''' stage Z value at each end, multiplies all four by factor and passes them on. A vertical
        ''' load, where both ends share one x, is interpolated along z. Any other load is
        ''' interpolated along x. stage picks which staged values GetZ, GetStageX and GetStageZ
        ''' return.
        ''' </summary>
        Public Sub Surcharge_GenerateMFXonSlice(ByRef load As SurchargeCalculations.Surcharge, ByRef stage As Integer, ByRef index As Integer, ByRef factor As Double, ByRef flag1 As Boolean, ByRef flag2 As Boolean)

            Dim OverlapL, OverlapR, LowerPoint, UpperPoint As Double
            Dim valL, valR, MforceL, MforceR As Double
            Dim Y0, Y1 As Double
            Dim valpx0, valpx1, valpy0, valpy1 As Double
            Dim intyl, intyr As Boolean
            Dim intxl, intxr As Double
            Dim xintl, yintl, xintr, yintr As Double

            ' Overlap test on x only. A load that ends left of LeftX or starts right of RightX is
            ' skipped.
            If load.GetX(0) <= RightX And load.GetX(1) >= LeftX Then

                ' Vertical load. It applies only when it is tied to no wall (negative WallIndex)
                ' or to this slice's wall.
                If load.GetX(0) = load.GetX(1) Then
                    If load.WallIndex < 0 OrElse Me.WallIndex = load.WallIndex Then

                        LowerPoint = load.GetX(0)
                        ' valL is the top line (LeftHead to RightHead) and valR is the base line
                        ' (BottomLeftY to BottomLevel), both taken at the load's x.
                        valL = GeometryHelpers.Find_VALinBetweenX(LowerPoint, LeftX, LeftHead, RightX, RightHead)
                        valR = GeometryHelpers.Find_VALinBetweenX(LowerPoint, LeftX, BottomLeftY, RightX, BottomLevel)

                        Y0 = load.GetZ(0, stage)
                        UpperPoint = LowerPoint
                        Y1 = load.GetZ(1, stage)

                        intyl = PointInSlice(LowerPoint, Y0)
                        intyr = PointInSlice(UpperPoint, Y1)

                        If intyl = True And intyr = True Then

                            ' Both ends lie inside the slice, so the staged end values are used
                            ' unchanged.
                            MforceL = load.GetStageX(0, stage)
                            MforceR = load.GetStageX(1, stage)
                            OverlapL = load.GetStageZ(0, stage)
                            OverlapR = load.GetStageZ(1, stage)

                        ElseIf intyl = False And intyr = True Then

                            ' End 0 lies outside. Above the top it is clipped to valL, otherwise
                            ' to the base valR. The stage values are interpolated against the
                            ' load's z ends at that level, and Y0 is moved onto the boundary so
                            ' the point passed on matches the values.
                            If Y0 > valL Then
                                valpx0 = load.GetZ(0, stage)
                                valpx1 = load.GetStageX(0, stage)
                                valpy0 = load.GetZ(1, stage)
                                valpy1 = load.GetStageX(1, stage)
                                MforceL = GeometryHelpers.Find_VALinBetweenX(valL, valpx0, valpx1, valpy0, valpy1)

                                valpx0 = load.GetZ(0, stage)
                                valpx1 = load.GetStageZ(0, stage)
                                valpy0 = load.GetZ(1, stage)
                                valpy1 = load.GetStageZ(1, stage)
                                OverlapL = GeometryHelpers.Find_VALinBetweenX(valL, valpx0, valpx1, valpy0, valpy1)
                                Y0 = valL

                            Else

                                valpx0 = load.GetZ(0, stage)
                                valpx1 = load.GetStageX(0, stage)
                                valpy0 = load.GetZ(1, stage)
                                valpy1 = load.GetStageX(1, stage)
                                MforceL = GeometryHelpers.Find_VALinBetweenX(valR, valpx0, valpx1, valpy0, valpy1)

                                valpx0 = load.GetZ(0, stage)
                                valpx1 = load.GetStageZ(0, stage)
                                valpy0 = load.GetZ(1, stage)
                                valpy1 = load.GetStageZ(1, stage)
                                OverlapL = GeometryHelpers.Find_VALinBetweenX(valR, valpx0, valpx1, valpy0, valpy1)
                                Y0 = valR

                            End If

                        ElseIf intyl = True And intyr = False Then

                            ' Mirror of the branch above for end 1. It is clipped to the top when
                            ' above valL, otherwise to the base valR.
                            If Y1 > valL Then

                                valpx0 = load.GetZ(0, stage)
                                valpx1 = load.GetStageX(0, stage)
                                valpy0 = load.GetZ(1, stage)
                                valpy1 = load.GetStageX(1, stage)
                                MforceR = GeometryHelpers.Find_VALinBetweenX(valL, valpx0, valpx1, valpy0, valpy1)

                                valpx0 = load.GetZ(0, stage)
                                valpx1 = load.GetStageZ(0, stage)
                                valpy0 = load.GetZ(1, stage)
                                valpy1 = load.GetStageZ(1, stage)
                                OverlapR = GeometryHelpers.Find_VALinBetweenX(valL, valpx0, valpx1, valpy0, valpy1)
                                Y1 = valL
                            Else

                                valpx0 = load.GetZ(0, stage)
                                valpx1 = load.GetStageX(0, stage)
                                valpy0 = load.GetZ(1, stage)
                                valpy1 = load.GetStageX(1, stage)
                                MforceR = GeometryHelpers.Find_VALinBetweenX(valR, valpx0, valpx1, valpy0, valpy1)

                                valpx0 = load.GetZ(0, stage)
                                valpx1 = load.GetStageZ(0, stage)
                                valpy0 = load.GetZ(1, stage)
                                valpy1 = load.GetStageZ(1, stage)
                                OverlapR = GeometryHelpers.Find_VALinBetweenX(valR, valpx0, valpx1, valpy0, valpy1)
                                Y1 = valR

                            End If

                        Else
                            ' And binds tighter than Or, so this exits when both ends are above
                            ' the top or both are below the base. Otherwise the load spans the
                            ' slice vertically.
                            If Y0 > valL And Y1 > valL Or Y0 < valR And Y1 < valR Then Exit Sub
                            valpx0 = load.GetZ(0, stage)
                            valpx1 = load.GetStageX(0, stage)
                            valpy0 = load.GetZ(1, stage)
                            valpy1 = load.GetStageX(1, stage)
                            ' End 0 is pinned to the base level and end 1 to the top level, each
                            ' with values interpolated along z.
                            MforceL = GeometryHelpers.Find_VALinBetweenX(valR, valpx0, valpx1, valpy0, valpy1)

                            valpx0 = load.GetZ(0, stage)
                            valpx1 = load.GetStageZ(0, stage)
                            valpy0 = load.GetZ(1, stage)
                            valpy1 = load.GetStageZ(1, stage)
                            OverlapL = GeometryHelpers.Find_VALinBetweenX(valR, valpx0, valpx1, valpy0, valpy1)
                            Y0 = valR

                            valpx0 = load.GetZ(0, stage)
                            valpx1 = load.GetStageX(0, stage)
                            valpy0 = load.GetZ(1, stage)
                            valpy1 = load.GetStageX(1, stage)
                            MforceR = GeometryHelpers.Find_VALinBetweenX(valL, valpx0, valpx1, valpy0, valpy1)

                            valpx0 = load.GetZ(0, stage)
                            valpx1 = load.GetStageZ(0, stage)
                            valpy0 = load.GetZ(1, stage)
                            valpy1 = load.GetStageZ(1, stage)
                            OverlapR = GeometryHelpers.Find_VALinBetweenX(valL, valpx0, valpx1, valpy0, valpy1)
                            Y1 = valL

                        End If
                    Else
                        Exit Sub

                    End If
                Else
                    ' Clips the load's x span to the slice. With LeftX = 0, RightX = 2 and a load
                    ' from x = 1 to 5, the ends become 1 and 2.
                    LowerPoint = Math.Max(LeftX, load.GetX(0))
                    UpperPoint = Math.Min(RightX, load.GetX(1))

                    ' A surface load takes its elevations from the slice's top line. Its values
                    ' are interpolated by x at the clipped ends, and no containment test is made.
                    If load.IsSurface Then

                        Y1 = GeometryHelpers.Find_VALinBetweenX(UpperPoint, LeftX, LeftHead, RightX, RightHead)
                        Y0 = GeometryHelpers.Find_VALinBetweenX(LowerPoint, LeftX, LeftHead, RightX, RightHead)

                        valpx0 = load.GetX(0)
                        valpx1 = load.GetStageX(0, stage)
                        valpy0 = load.GetX(1)
                        valpy1 = load.GetStageX(1, stage)
                        MforceL = GeometryHelpers.Find_VALinBetweenX(LowerPoint, valpx0, valpx1, valpy0, valpy1)

                        valpx0 = load.GetX(0)
                        valpx1 = load.GetStageX(0, stage)
                        valpy0 = load.GetX(1)
                        valpy1 = load.GetStageX(1, stage)
                        MforceR = GeometryHelpers.Find_VALinBetweenX(UpperPoint, valpx0, valpx1, valpy0, valpy1)

                        valpx0 = load.GetX(0)
                        valpx1 = load.GetStageZ(0, stage)
                        valpy0 = load.GetX(1)
                        valpy1 = load.GetStageZ(1, stage)
                        OverlapL = GeometryHelpers.Find_VALinBetweenX(LowerPoint, valpx0, valpx1, valpy0, valpy1)

                        valpx0 = load.GetX(0)
                        valpx1 = load.GetStageZ(0, stage)
                        valpy0 = load.GetX(1)
                        valpy1 = load.GetStageZ(1, stage)
                        OverlapR = GeometryHelpers.Find_VALinBetweenX(UpperPoint, valpx0, valpx1, valpy0, valpy1)

                    Else

                        ' Elevations of the load line at the clipped x ends. These are tested
                        ' against the slice next.
                        valpx0 = load.GetX(0)
                        valpx1 = load.GetZ(0, stage)
                        valpy0 = load.GetX(1)
                        valpy1 = load.GetZ(1, stage)

                        Y0 = GeometryHelpers.Find_VALinBetweenX(LowerPoint, valpx0, valpx1, valpy0, valpy1)

                        valpx0 = load.GetX(0)
                        valpx1 = load.GetZ(0, stage)
                        valpy0 = load.GetX(1)
                        valpy1 = load.GetZ(1, stage)
                        Y1 = GeometryHelpers.Find_VALinBetweenX(UpperPoint, valpx0, valpx1, valpy0, valpy1)

                        intyl = PointInSlice(LowerPoint, Y0)
                        intyr = PointInSlice(UpperPoint, Y1)

                        ' Both clipped ends are inside, so the values are interpolated directly at
                        ' LowerPoint and UpperPoint.
                        If (intyl = True) And (intyr = True) Then
                            ' entirely within slice
                            valpx0 = load.GetX(0)
                            valpx1 = load.GetStageX(0, stage)
                            valpy0 = load.GetX(1)
                            valpy1 = load.GetStageX(1, stage)
                            MforceL = GeometryHelpers.Find_VALinBetweenX(LowerPoint, valpx0, valpx1, valpy0, valpy1)
                            MforceR = GeometryHelpers.Find_VALinBetweenX(UpperPoint, valpx0, valpx1, valpy0, valpy1)

                            ' valpx0 and valpy0 still hold the load's x ends from above, so only
                            ' the stage Z end values need to change.
                            valpx1 = load.GetStageZ(0, stage)
                            valpy1 = load.GetStageZ(1, stage)
                            OverlapL = GeometryHelpers.Find_VALinBetweenX(LowerPoint, valpx0, valpx1, valpy0, valpy1)
                            OverlapR = GeometryHelpers.Find_VALinBetweenX(UpperPoint, valpx0, valpx1, valpy0, valpy1)

                        ElseIf intyl = False And intyr = True Then
                            ' Boundary levels are evaluated at the clipped left end to decide
                            ' which boundary that end lies beyond.
                            valL = GeometryHelpers.Find_VALinBetweenX(LowerPoint, LeftX, LeftHead, RightX, RightHead)
                            valR = GeometryHelpers.Find_VALinBetweenX(LowerPoint, LeftX, BottomLeftY, RightX, BottomLevel)

                            ' Left end above the top line. The load segment's crossing with the
                            ' top line becomes the new left end, and the method exits if the
                            ' segment never reaches it.
                            If Y0 > valL Then
                                ' on the left
                                If Not GeometryHelpers.LineSegmentsIntesect(LowerPoint, Y0, UpperPoint, Y1, LeftX, LeftHead, RightX, RightHead, xintl, yintl) Then Exit Sub
                                valpx0 = load.GetX(0)
                                valpx1 = load.GetStageX(0, stage)
                                valpy0 = load.GetX(1)
                                valpy1 = load.GetStageX(1, stage)
                                MforceL = GeometryHelpers.Find_VALinBetweenX(xintl, valpx0, valpx1, valpy0, valpy1)

                                valpx0 = load.GetX(0)
                                valpx1 = load.GetStageZ(0, stage)
                                valpy0 = load.GetX(1)
                                valpy1 = load.GetStageZ(1, stage)
                                OverlapL = GeometryHelpers.Find_VALinBetweenX(xintl, valpx0, valpx1, valpy0, valpy1)
                                LowerPoint = xintl
                                Y0 = yintl
                            ElseIf Y0 < valR Then
                                ' on the right
                                If Not GeometryHelpers.LineSegmentsIntesect(LowerPoint, Y0, UpperPoint, Y1, LeftX, BottomLeftY, RightX, BottomLevel, xintl, yintl) Then Exit Sub
                                valpx0 = load.GetX(0)
                                valpx1 = load.GetStageX(0, stage)
                                valpy0 = load.GetX(1)
                                valpy1 = load.GetStageX(1, stage)
                                MforceL = GeometryHelpers.Find_VALinBetweenX(xintl, valpx0, valpx1, valpy0, valpy1)

                                valpx0 = load.GetX(0)
                                valpx1 = load.GetStageZ(0, stage)
                                valpy0 = load.GetX(1)
                                valpy1 = load.GetStageZ(1, stage)
                                OverlapL = GeometryHelpers.Find_VALinBetweenX(xintl, valpx0, valpx1, valpy0, valpy1)
                                LowerPoint = xintl
                                Y0 = yintl
                            Else
                                ' Outside the slice but neither above the top nor below the base,
                                ' so no load is applied.
                                Exit Sub
                            End If

                        ElseIf intyl = True And intyr = False Then
                            ' Same logic for the right end, using boundary levels taken at
                            ' UpperPoint.
                            valL = GeometryHelpers.Find_VALinBetweenX(UpperPoint, LeftX, LeftHead, RightX, RightHead)
                            valR = GeometryHelpers.Find_VALinBetweenX(UpperPoint, LeftX, BottomLeftY, RightX, BottomLevel)

                            If Y1 > valL Then
                                'on the left
                                If Not GeometryHelpers.LineSegmentsIntesect(LowerPoint, Y0, UpperPoint, Y1, LeftX, LeftHead, RightX, RightHead, xintr, yintr) Then Exit Sub
                                valpx0 = load.GetX(0)
                                valpx1 = load.GetStageX(0, stage)
                                valpy0 = load.GetX(1)
                                valpy1 = load.GetStageX(1, stage)
                                MforceR = GeometryHelpers.Find_VALinBetweenX(xintr, valpx0, valpx1, valpy0, valpy1)

                                valpx0 = load.GetX(0)
                                valpx1 = load.GetStageZ(0, stage)
                                valpy0 = load.GetX(1)
                                valpy1 = load.GetStageZ(1, stage)
                                OverlapR = GeometryHelpers.Find_VALinBetweenX(xintr, valpx0, valpx1, valpy0, valpy1)
                                UpperPoint = xintr
                                Y1 = yintr
                            ElseIf Y1 < valR Then
                                'on the right
                                If Not GeometryHelpers.LineSegmentsIntesect(LowerPoint, Y0, UpperPoint, Y1, LeftX, BottomLeftY, RightX, BottomLevel, xintr, yintr) Then Exit Sub
                                valpx0 = load.GetX(0)
                                valpx1 = load.GetStageX(0, stage)
                                valpy0 = load.GetX(1)
                                valpy1 = load.GetStageX(1, stage)
                                MforceR = GeometryHelpers.Find_VALinBetweenX(xintr, valpx0, valpx1, valpy0, valpy1)

                                valpx0 = load.GetX(0)
                                valpx1 = load.GetStageZ(0, stage)
                                valpy0 = load.GetX(1)
                                valpy1 = load.GetStageZ(1, stage)
                                OverlapR = GeometryHelpers.Find_VALinBetweenX(xintr, valpx0, valpx1, valpy0, valpy1)
                                UpperPoint = xintr
                                Y1 = yintr
                            Else
                                Exit Sub
                            End If

                        Else
                            ' line outside slice
                            intxl = CDbl(GeometryHelpers.LineSegmentsIntesect(load.GetX(0), load.GetZ(0, stage), load.GetX(1), load.GetZ(1, stage), LeftX, LeftHead, RightX, RightHead, xintl, yintl))
                            intxr = CDbl(GeometryHelpers.LineSegmentsIntesect(load.GetX(0), load.GetZ(0, stage), load.GetX(1), load.GetZ(1, stage), LeftX, BottomLeftY, RightX, BottomLevel, xintr, yintr))
                            ' CDbl of a Boolean gives -1 for True and 0 for False, so 0 here means
                            ' one boundary line is not crossed. Both crossings are required.
                            If intxl = 0 Or intxr = 0 Then Exit Sub

                            ' The left end takes the top-line crossing and the right end takes the
                            ' base-line crossing, with values interpolated at each crossing's x.
                            LowerPoint = xintl
                            Y0 = yintl
                            valpx0 = load.GetX(0)
                            valpx1 = load.GetStageX(0, stage)
                            valpy0 = load.GetX(1)
                            valpy1 = load.GetStageX(1, stage)
                            MforceL = GeometryHelpers.Find_VALinBetweenX(LowerPoint, valpx0, valpx1, valpy0, valpy1)
                            valpx0 = load.GetX(0)
                            valpx1 = load.GetStageZ(0, stage)
                            valpy0 = load.GetX(1)
                            valpy1 = load.GetStageZ(1, stage)
                            OverlapL = GeometryHelpers.Find_VALinBetweenX(LowerPoint, valpx0, valpx1, valpy0, valpy1)

                            UpperPoint = xintr
                            Y1 = yintr
                            valpx0 = load.GetX(0)
                            valpx1 = load.GetStageX(0, stage)
                            valpy0 = load.GetX(1)
                            valpy1 = load.GetStageX(1, stage)
                            MforceR = GeometryHelpers.Find_VALinBetweenX(UpperPoint, valpx0, valpx1, valpy0, valpy1)

                            valpx0 = load.GetX(0)
                            valpx1 = load.GetStageZ(0, stage)
                            valpy0 = load.GetX(1)
                            valpy1 = load.GetStageZ(1, stage)
                            OverlapR = GeometryHelpers.Find_VALinBetweenX(UpperPoint, valpx0, valpx1, valpy0, valpy1)
                        End If

                    End If
                End If
            Else
                Exit Sub
            End If
            ' factor scales only the four load values. The end positions are left as found.
            MforceL *= factor
            MforceR *= factor
            OverlapL *= factor
            OverlapR *= factor
            ' index, flag1 and flag2 are not used here and are passed through unchanged.
            Call Surcharge_GenerateMomentsForcesXYToSlice(MforceL, OverlapL, LowerPoint, Y0, MforceR, OverlapR, UpperPoint, Y1, index, flag1, flag2)

        End Sub

        ''' <summary>
        ''' Splits the slice's average base load between its two sides in proportion to Capacity and
        ''' Demand. It then forms matching terms for each side and rescales them to average
        ''' EffectiveForce / Length. Finally it derives lateral stress and curvature terms for each
        ''' side from that side's height. L is only read.
        ''' </summary>
        Public Sub GenerateNormalStresses(ByRef L As Double)
            Dim P As Double
            Dim A As Double

            Dim Q As Double

            ' Capacity 2, Demand 6 and Area / Length = 8 give A = 4, LeftAnchorForce = 4 and Exit
            ' = 12. The two always average to P.
            A = (Capacity + Demand) * 0.5
            ' Zero total skips the base split and leaves LeftAnchorForce, Exit, Entry and Reaction
            ' with their earlier values.
            If A = 0 Then GoTo ThirdRedge
            P = Area / Length
            LeftAnchorForce = P * Capacity / A
            Me.[Exit] = P * Demand / A

            ' A is reused here as the target average for the two side terms.
            A = EffectiveForce / Length
            ' Math.Tan works in radians, so Depth and RightBaseAngle are used as angles in
            ' radians.
            Entry = (LeftAnchorForce * Math.Tan(Depth) + LeftC) / L
            Reaction = (Me.[Exit] * Math.Tan(RightBaseAngle) + Acceleration) / L

            ' Entry 3 and Reaction 5 give Q = 4. With A = 6 both are scaled by 1.5 to 4.5 and 7.5,
            ' which average 6. A zero average is left unscaled.
            Q = 0.5 * (Entry + Reaction)
            If A <> Q AndAlso Q <> 0 Then
                Entry *= A / Q
                Reaction *= A / Q
            End If
ThirdRedge:
            ' Only a positive side height is used, which avoids division by zero or by a negative
            ' height. Otherwise the old values remain.
            If BottomLeftY < LeftHead Then
                LeftLateralStress = -DR_Side * InterSliceForceLeft / (LeftHead - BottomLeftY)
                ' The curvature term divides by the cube of the side height.
                LeftCurvature = 3 * ExtraLoadX / (LeftHead - BottomLeftY) ^ 3
            End If
            If BottomLevel < RightHead Then
                RightLateralStress = DR_Side * LeftLoad / (RightHead - BottomLevel)
                RightCurvature = 3 * BottomShift / (RightHead - BottomLevel) ^ 3
            End If
        End Sub

        ''' <summary>
        ''' Solves a balance of the slice's terms for the height of the interslice thrust. It sets
        ''' Psi on the right side when ob &lt;= 0 and Chi on the left side otherwise, then clamps
        ''' the result to a band of that side's height. P, bEndOfSeries and ob are only read.
        ''' </summary>
        Public Sub IntersliceForceLocation(ByRef P As Double, ByRef bEndOfSeries As Boolean, ByVal ob As Integer)
            Dim B, A, F, D As Double
            ' Defaults are the mean base level and half widths measured from the slice's mid x.
            ' For a normal slice B and D are equal.
            F = 0.5 * (BottomLeftY + BottomLevel)
            A = 0.5 * (LeftX + RightX)
            B = A - LeftX
            D = RightX - A
            If ob <= 0 Then

                ' At the end of a series the lever arms come from DeltaX and a stored constant
                ' instead, with B three times D, and F moves off the midpoint along the base.
                If bEndOfSeries Then
                    D = DeltaX / BinaryResources.GetDouble(43)
                    B = 3 * DeltaX / BinaryResources.GetDouble(43)
                    F = BottomLevel + (BottomLeftY - BottomLevel) / BinaryResources.GetDouble(43)
                End If
                ' Solved by dividing by BottomShift. When that is zero, Psi falls back to the
                ' midpoint of the right side.
                If BottomShift <> 0 Then
                    Me.Psi = (Me.Gradient + Me.ExtraLoadX * (P - F) - Me.InterSliceForceLeft * B - Me.LeftLoad * D) / Me.BottomShift + F
                Else
                    Me.Psi = 0.5 * (RightHead + BottomLevel)
                End If
                ' B is reused as the right side's height so the clamp scales with it.
                B = RightHead - BottomLevel

                If Psi < BottomLevel + BinaryResources.GetDouble(69) * B Then
                    Psi = BottomLevel + BinaryResources.GetDouble(69) * B
                End If
                ' The upper bound is applied last, so it wins if the two stored bounds ever cross.
                If Psi > BottomLevel + BinaryResources.GetDouble(58) * B Then
                    Psi = BottomLevel + BinaryResources.GetDouble(58) * B
                End If
            Else

                ' Mirror for the left side. B and D swap roles, F moves from the left base, and
                ' the division is by ExtraLoadX.
                If bEndOfSeries Then
                    B = DeltaX / BinaryResources.GetDouble(43)
                    D = 3 * DeltaX / BinaryResources.GetDouble(43)
                    F = BottomLeftY + (BottomLevel - BottomLeftY) / BinaryResources.GetDouble(43)
                End If
                If ExtraLoadX <> 0 Then
                    Chi = (Me.Gradient + Me.BottomShift * (P - F) - Me.InterSliceForceLeft * B - Me.LeftLoad * D) / Me.ExtraLoadX + F
                Else
                    Chi = 0.5 * (LeftHead + BottomLeftY)
                End If
                B = LeftHead - BottomLeftY
                ' Chi is clamped within the left side's height, again applying the upper bound
                ' last.
                If Chi < BottomLeftY + BinaryResources.GetDouble(69) * B Then
                    Chi = BottomLeftY + BinaryResources.GetDouble(69) * B
                End If
                If Chi > BottomLeftY + BinaryResources.GetDouble(2) * B Then
                    Chi = BottomLeftY + BinaryResources.GetDouble(2) * B
                End If
            End If

        End Sub

        ''' <summary>
        ''' Seismic moment about Ptxy, with ob setting its sign. Bearing acts on a vertical lever
        ''' arm from Ptxy.Y to Moment, and ExtraLoadY3 acts on a horizontal arm from the slice mid x
        ''' to Ptxy.X. For ob = 1, Bearing = 10, Moment = 5, Ptxy = (3, 2), ExtraLoadY3 = 4 and mid
        ''' x = 1, the result is -30 - 8 = -38. With ob = -1 it is 38.
        ''' </summary>
        Public Function MX_SeismicAboutPT(ByRef Ptxy As GraphDrawing2.DataPoint, ByRef ob As Integer) As Double
            Dim MX As Double
            MX += -ob * Bearing * (Me.Moment - Ptxy.Y)
            MX += -ob * ExtraLoadY3 * (Ptxy.X - 0.5 * (LeftX + RightX))

            Return MX
        End Function

    End Class

End Module
