' Adds stage-dependent external loads to the slices of a slope stability analysis by increasing
' each slice's BottomWaterForce. Qy_LineLoad gives a single point load to the slice whose X range
' holds it. The Qy_StripLoads overloads walk every active surcharge, get a load factor for it from
' LoadFactorSlope_StripSurcharge, and ask Qy_StripLoad for each slice's share. Qy_StripLoad clips
' the surcharge's two end points to one slice, integrates the linearly varying pressure over the
' clipped length as a trapezoid, and scales the result by that factor. The Slices array must
' already be built, because every routine adds to the existing totals and never resets them.
Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

#Region "Loading routines"
        ''' <summary>
        ''' Adds the whole stage load, scaled by Factor, to at most one slice. Slice ranges are
        ''' half-open, [LeftX, RightX), so a load lying exactly on the shared edge of two slices
        ''' goes to the right-hand slice. A load at the last slice's RightX matches no slice and
        ''' adds nothing.
        ''' </summary>
        Public Sub Qy_LineLoad(ByRef Stage As Integer,
                               ByRef Load As LineLoads.LineLoad,
                               ByRef Section As SummaryTableBuilder.DesignSection,
                               ByRef Analysis As SlopeAnalysis,
                               ByRef Factor As Double,
                               ByRef Project As CountryLookup.ProjectModel)
            Dim dB As Integer
            ' Upper bound, not count, so the loops below include the last slice.
            Dim nb As Integer = Analysis.Slices.GetUpperBound(0)
            Dim YBottom As Double

            ' A surface load needs no depth check: once its X falls inside a slice, it counts in
            ' full.
            If Load.IsSurface Then
                For dB = 0 To nb
                    If Load.XPosition >= Analysis.Slices(dB).LeftX And Load.XPosition < Analysis.Slices(dB).RightX Then
                        Analysis.Slices(dB).BottomWaterForce += Load.PzLoads(Stage) * Factor
                        ' Exit stops the search at the first matching slice, so the load is never
                        ' counted twice.
                        Exit Sub
                    End If
                Next dB
            End If
            ' A buried load counts only if its stage Z lies between the slip base and the ground
            ' surface at its X.
            If Not Load.IsSurface Then
                For dB = 0 To nb
                    If Load.XPosition >= Analysis.Slices(dB).LeftX And Load.XPosition < Analysis.Slices(dB).RightX Then
                        Dim YSurface As Double = SurfaceCalculations.Y_SurfaceGeneral(Stage, Load.XPosition, Section, Project)
                        ' Linear interpolation of the slice base, from BottomLeftY at LeftX toward
                        ' BottomLevel at LeftX + DeltaX. Example: LeftX 2, DeltaX 2, BottomLeftY
                        ' 1, BottomLevel 2 and load X 3 give YBottom = 0.5 * 1 + 1 = 1.5.
                        YBottom = (Analysis.Slices(dB).BottomLevel - Analysis.Slices(dB).BottomLeftY) / Analysis.Slices(dB).DeltaX * (Load.XPosition - Analysis.Slices(dB).LeftX) + Analysis.Slices(dB).BottomLeftY
                        ' Both bounds are inclusive. If the depth fails, the loop goes on, but a
                        ' later slice still needs its own X range to hold the load.
                        If YSurface >= Load.ZPositions(Stage) And Load.ZPositions(Stage) >= YBottom Then
                            Analysis.Slices(dB).BottomWaterForce += Load.PzLoads(Stage) * Factor
                            Exit Sub
                        End If
                    End If
                Next dB
            End If
        End Sub

        'this routine find the loading factor due to the whole surface pressure acting on single member i
        'Surface load is supported to be in Z Direction
        Public Sub Qy_StripLoads(ByRef Stage As Integer,
                                 ByRef Analysis As SlopeAnalysis,
                                 ByRef Section As SummaryTableBuilder.DesignSection,
                                 ByRef Codes As SoilCodeDefaults.SoilCodeSet,
                                 ByRef Mode1 As Integer,
                                 ByRef Mode2 As Integer,
                                 ByRef Flag1 As Boolean,
                                 ByRef Value1 As Double,
                                 ByRef Flag2 As Boolean,
                                 ByRef Point As SlipPoint,
                                 ByRef Project As CountryLookup.ProjectModel)
            Dim dB As Integer
            Dim dC As Integer
            Dim nb As Integer
            Dim Chx As Double
            Dim Pjs As Double
            Dim Pis As Double
            Dim StripInfo As String = ""
            Dim MSurchargeLinear As Double


            ' Reads the surcharges stored on the design section. The overload below does the same
            ' work with a list supplied by the caller.
            If Section.Surcharges.Count = 0 Then Exit Sub
            ' Any exception is swallowed. Forces already added to slices stay in place, and the
            ' remaining surcharges are skipped.
            Try
                'For each surcharge find the loading factor due to a uniformly distributed surface load
                MSurchargeLinear = Codes.Cases(0).F_LV
                nb = Analysis.Slices.GetUpperBound(0)
                For dC = 0 To Section.Surcharges.Count - 1
                    If Section.Surcharges(dC).IsActive(Stage) Then

                        ' The factor is worked out once per surcharge and used for every slice, so
                        ' all slices of one surcharge share the same scaling.
                        MSurchargeLinear = LoadFactorSlope_StripSurcharge(Stage, Section.Surcharges(dC), dC, Flag2, Section, Codes, Mode1, StripInfo, Mode2, Flag1, Value1, Point.X, Point.Y)

                        For dB = 0 To nb

                            ' The slice corners go in as the strip: base from (LeftX, BottomLeftY)
                            ' to (RightX, BottomLevel), with LeftHead and RightHead as the top
                            ' edge that line loads are clipped against. Pjs and Pis are reused as
                            ' scratch outputs across calls.
                            Chx = Qy_StripLoad(Stage, Section.Surcharges(dC), Analysis.Slices(dB).LeftX, Analysis.Slices(dB).BottomLeftY,
                                    Analysis.Slices(dB).RightX, Analysis.Slices(dB).BottomLevel, Analysis.Slices(dB).LeftHead, Analysis.Slices(dB).RightHead,
                                    Section, Pjs, Pis, MSurchargeLinear, Project)

                            ' Contributions from every surcharge build up on the same slice field.
                            Analysis.Slices(dB).BottomWaterForce += Chx
                        Next dB

                    End If
                Next dC
            Catch ex As Exception
            End Try
        End Sub

        'this routine find the loading factor due to the whole surface pressure acting on single member i
        'Surface load is supported to be in Z Direction
        Public Sub Qy_StripLoads(ByRef Stage As Integer,
                                 ByRef Analysis As SlopeAnalysis,
                                 ByRef Section As SummaryTableBuilder.DesignSection,
                                 ByRef Codes As SoilCodeDefaults.SoilCodeSet,
                                 ByRef Mode1 As Integer,
                                 ByRef Mode2 As Integer,
                                 ByRef Flag1 As Boolean,
                                 ByRef Value1 As Double,
                                 ByRef Flag2 As Boolean,
                                 ByRef Point As SlipPoint,
                                 ByRef Project As CountryLookup.ProjectModel,
                                 ByRef ListSurcharges As List(Of SurchargeCalculations.Surcharge))
            Dim dB As Integer
            Dim dC As Integer
            Dim nb As Integer
            Dim Chx As Double
            Dim Pjs As Double
            Dim Pis As Double
            Dim StripInfo As String
            Dim MSurchargeLinear As Double


            ' Same procedure as the section-based overload, except the surcharges come from
            ' ListSurcharges. The index dC passed on is the position in this list.
            If ListSurcharges.Count = 0 Then Exit Sub
            ' Exceptions are swallowed here too. Partial loading stays on the slices.
            Try
                'For each surcharge find the loading factor due to a uniformly distributed surface load
                MSurchargeLinear = Codes.Cases(0).F_LV
                nb = Analysis.Slices.GetUpperBound(0)
                For dC = 0 To ListSurcharges.Count - 1
                    If ListSurcharges(dC).IsActive(Stage) Then

                        ' The factor for this surcharge replaces the code default before the slice
                        ' loop.
                        MSurchargeLinear = LoadFactorSlope_StripSurcharge(Stage, ListSurcharges(dC), dC, Flag2, Section, Codes, Mode1, StripInfo, Mode2, Flag1, Value1, Point.X, Point.Y)

                        For dB = 0 To nb

                            Chx = Qy_StripLoad(Stage, ListSurcharges(dC), Analysis.Slices(dB).LeftX, Analysis.Slices(dB).BottomLeftY,
                                    Analysis.Slices(dB).RightX, Analysis.Slices(dB).BottomLevel, Analysis.Slices(dB).LeftHead, Analysis.Slices(dB).RightHead,
                                    Section, Pjs, Pis, MSurchargeLinear, Project)

                            Analysis.Slices(dB).BottomWaterForce += Chx
                        Next dB

                    End If
                Next dC
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Returns one surcharge's force on one slice, times FL_Linear. An inactive surcharge, or
        ''' one that never reaches the slice, leaves the function value at its default 0. For
        ''' surface loads and vertical line loads, the clipped end pressures are also written back
        ''' through Pjs and Pis.
        ''' </summary>
        Public Function Qy_StripLoad(ByRef Stage As Integer, ByRef Surch As SurchargeCalculations.Surcharge, ByRef XLeft As Double, ByRef YBottomLeft As Double,
                                     ByRef XRight As Double, ByRef YBottomRight As Double, ByRef YTopLeft As Double, ByRef YTopRight As Double,
                                     ByRef Section As SummaryTableBuilder.DesignSection, ByRef Pjs As Double, ByRef Pis As Double, ByRef FL_Linear As Double,
                                     ByRef Project As CountryLookup.ProjectModel) As Double
            If Surch.IsActive(Stage) Then
                Dim dPdx As Double
                Dim a1 As Double
                Dim b1 As Double
                Dim XJ As Double
                Dim XI As Double
                Dim YJ As Double
                Dim YI As Double
                Dim StripNodeJ As Double
                Dim StripNodeI As Double
                Dim ChX As Double
                Dim ChY As Double
                Dim LengthXInt As Double
                ' pointIdx counts the points found and starts at -1, so the first point goes to index 0
                ' and the second to index 1, which jumps to TwoPoints.
                Dim pointIdx As Double = -1
                ' Only indices 0 and 1 are ever filled, because the search jumps to TwoPoints as
                ' soon as the second point is stored.
                Dim XInt() As Double = New Double(2) {}
                Dim ZInt() As Double = New Double(2) {}
                Dim PressureInt() As Double = New Double(2) {}

                ' Surface loads are clipped in X only and measured along the ground surface. Line
                ' loads are clipped against the full slice quadrilateral.
                If Surch.IsSurface = True Then
                    'SURFACE LOAD
                    If (Surch.GetX(0) < XLeft And Surch.GetX(1) < XLeft Or Surch.GetX(0) > XRight And Surch.GetX(1) > XRight) = False Then

                        ' Pressure gradient per unit X. Every clipped pressure below comes from
                        ' interpolating between the two end pressures.
                        dPdx = (Surch.GetStageZ(1, Stage) - Surch.GetStageZ(0, Stage)) / (Surch.GetX(1) - Surch.GetX(0))

                        If Surch.GetX(0) < Surch.GetX(1) Then
                            ' Here the surcharge covers the whole slice, so both ends are clipped
                            ' to the slice edges.
                            If (Surch.GetX(0) < XLeft And Surch.GetX(1) > XRight) Then
                                'THE SURFACE CROSSES THE STRIP
                                XJ = XLeft
                                Pjs = Surch.GetStageZ(0, Stage) + dPdx * (XJ - Surch.GetX(0))
                                XI = XRight
                                Pis = Surch.GetStageZ(0, Stage) + dPdx * (XI - Surch.GetX(0))
                                GoTo SurfaceLength
                            End If
                        ElseIf (Surch.GetX(1) < XLeft And Surch.GetX(0) > XRight) Then
                            'THE SURFACE CROSSES THE STRIP
                            XJ = XLeft
                            Pjs = Surch.GetStageZ(0, Stage) + dPdx * (XJ - Surch.GetX(0))
                            XI = XRight
                            Pis = Surch.GetStageZ(0, Stage) + dPdx * (XI - Surch.GetX(0))
                            GoTo SurfaceLength
                        End If
                        'Is the stripnode within the surface?
                        If (Surch.GetX(0) >= XLeft And Surch.GetX(0) <= XRight) Then
                            XJ = Surch.GetX(0)
                            Pjs = Surch.GetStageZ(0, Stage)
                            ' Both ends inside: the loaded length is the surcharge itself.
                            If (Surch.GetX(1) >= XLeft And Surch.GetX(1) <= XRight) Then
                                XI = Surch.GetX(1)
                                Pis = Surch.GetStageZ(1, Stage)
                                GoTo SurfaceLength
                            ElseIf (Surch.GetX(1) > XRight) Then
                                'CASE THE END OF SURFACE UNDER THAN THE STRIP
                                XI = XRight
                                Pis = Pjs + dPdx * (XI - XJ)
                                GoTo SurfaceLength
                            ElseIf (Surch.GetX(1) < XLeft) Then
                                ' End 1 lies past the left edge, for a surcharge given right to
                                ' left.
                                XI = XLeft
                                Pis = Pjs + dPdx * (XI - XJ)
                                GoTo SurfaceLength
                            End If
                        End If
                        ' Reached only when end 0 lies outside the slice. If end 1 is outside too,
                        ' the crossing cases above have already been ruled out, so nothing loads
                        ' this slice.
                        If (Surch.GetX(1) >= XLeft And Surch.GetX(1) <= XRight) = False Then GoTo Finish
                        XI = Surch.GetX(1)
                        Pis = Surch.GetStageZ(1, Stage)
                        ' End 1 is inside, so J is clipped to whichever edge end 0 lies beyond.
                        If Surch.GetX(0) > XRight Then
                            XJ = XRight
                            Pjs = Pis + dPdx * (XJ - XI)
                        ElseIf Surch.GetX(0) < XLeft Then
                            XJ = XLeft
                            Pjs = Pis + dPdx * (XJ - XI)
                        Else
                            ' Both ends are checked as outside before this point, so this branch
                            ' is a guard that returns 0.
                            GoTo Finish
                        End If
SurfaceLength:
                        ' Ground levels at the clipped nodes, so the length follows the sloping
                        ' surface rather than the horizontal span.
                        YJ = SurfaceCalculations.Y_SurfaceGeneral(Stage, XJ, Section, Project)
                        YI = SurfaceCalculations.Y_SurfaceGeneral(Stage, XI, Section, Project)
                        ' Example: XJ 2, XI 5, YJ 10, YI 14 give a length of 5.
                        LengthXInt = Math.Sqrt((XJ - XI) ^ 2 + (YJ - YI) ^ 2)
                        ' Trapezoid rule. With Pjs 10 and Pis 20 over that length, the force is
                        ' (10 + 20) * 5 / 2 = 75, before FL_Linear.
                        Qy_StripLoad = (Pjs + Pis) * LengthXInt / 2
                        'SURFACE LOAD
                    End If
                ElseIf Surch.IsSurface = False Then

                    'LINE LOAD
                    a1 = (YTopRight - YTopLeft) / (XRight - XLeft)
                    ' a1 and b1 are the slopes of the top and base edges across the slice. They
                    ' give the edge heights at any X inside it.
                    b1 = (YBottomRight - YBottomLeft) / (XRight - XLeft)
                    ' A vertical line load is handled in Z, because its X gradient would divide by
                    ' zero.
                    If Surch.GetX(0) = Surch.GetX(1) Then

                        ' Pressure gradient per unit Z along the vertical segment.
                        dPdx = (Surch.GetStageZ(1, Stage) - Surch.GetStageZ(0, Stage)) / (Surch.GetZ(1, Stage) - Surch.GetZ(0, Stage))

                        ' Only a vertical segment whose X lies inside the slice is handled here.
                        ' Otherwise control falls through to the general search below.
                        If (XLeft <= Surch.GetX(0)) And (Surch.GetX(0) <= XRight) Then
                            ' StripNodeJ is the top-edge height and StripNodeI the base height at
                            ' the segment's X. The segment is clipped to the band between them.
                            StripNodeJ = YTopLeft + a1 * (Surch.GetX(0) - XLeft)
                            StripNodeI = YBottomLeft + b1 * (Surch.GetX(0) - XLeft)
                            ' Both ends on the same side of the band means no overlap.
                            If (Surch.GetZ(0, Stage) >= StripNodeJ) And (Surch.GetZ(1, Stage) >= StripNodeJ) Then
                                'STRIP NODES EXCLUDED
                                Qy_StripLoad = 0
                            ElseIf (Surch.GetZ(0, Stage) <= StripNodeI) And (Surch.GetZ(1, Stage) <= StripNodeI) Then
                                'STRIP NODES EXCLUDED
                                Qy_StripLoad = 0
                            ElseIf (StripNodeI <= Surch.GetZ(0, Stage)) And (Surch.GetZ(0, Stage) <= StripNodeJ) Then
                                ' End 0 lies inside the band. End 1 is either inside as well, or
                                ' is clipped to the top or base edge it passes.
                                If (StripNodeI <= Surch.GetZ(1, Stage)) And (Surch.GetZ(1, Stage) <= StripNodeJ) Then
                                    ' Whole segment inside: its length times the mean of the two
                                    ' end pressures.
                                    Qy_StripLoad = Math.Abs(Surch.GetZ(0, Stage) - Surch.GetZ(1, Stage)) * (Surch.GetStageZ(0, Stage) + Surch.GetStageZ(1, Stage)) / 2
                                ElseIf Surch.GetZ(1, Stage) > StripNodeJ Then
                                    ' Pressure at the top edge, interpolated in Z from end 0.
                                    Pis = dPdx * (StripNodeJ - Surch.GetZ(0, Stage)) + Surch.GetStageZ(0, Stage)
                                    Qy_StripLoad = (Surch.GetStageZ(0, Stage) + Pis) * Math.Abs(StripNodeJ - Surch.GetZ(0, Stage)) / 2
                                ElseIf Surch.GetZ(1, Stage) < StripNodeI Then
                                    Pis = dPdx * (StripNodeI - Surch.GetZ(0, Stage)) + Surch.GetStageZ(0, Stage)
                                    Qy_StripLoad = (Surch.GetStageZ(0, Stage) + Pis) * Math.Abs(StripNodeI - Surch.GetZ(0, Stage)) / 2
                                End If
                            Else
                                ' End 0 lies outside the band. Pis keeps end 1's pressure unless
                                ' end 1 must be clipped as well.
                                Pis = Surch.GetStageZ(1, Stage)
                                ' End 0 above the top: J is clipped to the top. If end 1 is also
                                ' below the base, the loaded length is the full band height.
                                If Surch.GetZ(0, Stage) > StripNodeJ Then
                                    Pjs = dPdx * (StripNodeJ - Surch.GetZ(0, Stage)) + Surch.GetStageZ(0, Stage)
                                    ' The segment spans the whole band, so both nodes are clipped
                                    ' and the length is top minus base.
                                    If Surch.GetZ(1, Stage) < StripNodeI Then
                                        Pis = dPdx * (StripNodeI - Surch.GetZ(0, Stage)) + Surch.GetStageZ(0, Stage)
                                        Qy_StripLoad = (Pjs + Pis) * Math.Abs(StripNodeJ - StripNodeI) / 2
                                        GoTo Finish
                                    End If
                                    ' End 1 lies inside the band, so the length runs from the top
                                    ' edge down to end 1.
                                    Qy_StripLoad = (Pjs + Pis) * Math.Abs(StripNodeJ - Surch.GetZ(1, Stage)) / 2
                                ElseIf Surch.GetZ(0, Stage) < StripNodeI Then
                                    ' Mirror case: end 0 below the base, clipped to the base.
                                    Pjs = dPdx * (StripNodeI - Surch.GetZ(0, Stage)) + Surch.GetStageZ(0, Stage)
                                    If Surch.GetZ(1, Stage) > StripNodeJ Then
                                        Pis = dPdx * (StripNodeJ - Surch.GetZ(0, Stage)) + Surch.GetStageZ(0, Stage)
                                        Qy_StripLoad = (Pjs + Pis) * Math.Abs(StripNodeJ - StripNodeI) / 2
                                        GoTo Finish
                                    End If
                                    Qy_StripLoad = (Pjs + Pis) * Math.Abs(StripNodeI - Surch.GetZ(1, Stage)) / 2
                                End If
                            End If
                            ' The vertical case is finished whatever the result, so the general
                            ' search is skipped.
                            GoTo Finish
                        End If
                    End If
                    ' Sloped line load: pressure varies linearly in X, taken from end 0.
                    dPdx = (Surch.GetStageZ(1, Stage) - Surch.GetStageZ(0, Stage)) / (Surch.GetX(1) - Surch.GetX(0))
                    ' Top and base heights at end 0's X, so the test below can decide whether end
                    ' 0 lies inside the slice.
                    StripNodeJ = YTopLeft + a1 * (Surch.GetX(0) - XLeft)
                    StripNodeI = YBottomLeft + b1 * (Surch.GetX(0) - XLeft)
                    ' End points that lie inside the slice count first, as clip points.
                    If (XLeft <= Surch.GetX(0)) And (Surch.GetX(0) <= XRight) Then
                        If (Surch.GetZ(0, Stage) <= StripNodeJ) And (Surch.GetZ(0, Stage) >= StripNodeI) Then
                            pointIdx += 1
                            XInt(CInt(pointIdx)) = Surch.GetX(0)
                            ZInt(CInt(pointIdx)) = Surch.GetZ(0, Stage)
                            If pointIdx = 1 Then GoTo TwoPoints
                        End If
                    End If
                    ' Edge heights recomputed at end 1's X for the same test.
                    StripNodeJ = YTopLeft + a1 * (Surch.GetX(1) - XLeft)
                    StripNodeI = YBottomLeft + b1 * (Surch.GetX(1) - XLeft)
                    If (XLeft <= Surch.GetX(1)) And (Surch.GetX(1) <= XRight) Then
                        If (Surch.GetZ(1, Stage) <= StripNodeJ) And (Surch.GetZ(1, Stage) >= StripNodeI) Then
                            pointIdx += 1
                            XInt(CInt(pointIdx)) = Surch.GetX(1)
                            ZInt(CInt(pointIdx)) = Surch.GetZ(1, Stage)
                            If pointIdx = 1 Then GoTo TwoPoints
                        End If
                    End If

                    ' Next the segment is tested against the slice's left edge, right edge, base
                    ' and top, in that order. Each crossing is one more clip point until two are
                    ' found.
                    If GeometryHelpers.LineSegmentsIntesect(XLeft, YBottomLeft, XLeft, YTopLeft, Surch.GetX(0), Surch.GetZ(0, Stage),
                            Surch.GetX(1), Surch.GetZ(1, Stage), ChX, ChY) Then
                        pointIdx += 1
                        XInt(CInt(pointIdx)) = ChX
                        ZInt(CInt(pointIdx)) = ChY
                        If pointIdx = 1 Then GoTo TwoPoints
                    End If

                    ' Right edge of the slice.
                    If GeometryHelpers.LineSegmentsIntesect(XRight, YBottomRight, XRight, YTopRight, Surch.GetX(0), Surch.GetZ(0, Stage),
                            Surch.GetX(1), Surch.GetZ(1, Stage), ChX, ChY) Then
                        pointIdx += 1
                        XInt(CInt(pointIdx)) = ChX
                        ZInt(CInt(pointIdx)) = ChY
                        If pointIdx = 1 Then GoTo TwoPoints
                    End If

                    ' Base of the slice, between its two bottom corners.
                    If GeometryHelpers.LineSegmentsIntesect(XLeft, YBottomLeft, XRight, YBottomRight, Surch.GetX(0), Surch.GetZ(0, Stage),
                            Surch.GetX(1), Surch.GetZ(1, Stage), ChX, ChY) Then
                        pointIdx += 1
                        XInt(CInt(pointIdx)) = ChX
                        ZInt(CInt(pointIdx)) = ChY
                        If pointIdx = 1 Then GoTo TwoPoints
                    End If

                    ' Top edge of the slice, from LeftHead to RightHead.
                    If GeometryHelpers.LineSegmentsIntesect(XLeft, YTopLeft, XRight, YTopRight, Surch.GetX(0), Surch.GetZ(0, Stage),
                            Surch.GetX(1), Surch.GetZ(1, Stage), ChX, ChY) Then
                        pointIdx += 1
                        XInt(CInt(pointIdx)) = ChX
                        ZInt(CInt(pointIdx)) = ChY
                        If pointIdx = 1 Then GoTo TwoPoints
                    End If

                    If GeometryHelpers.LineSegmentsIntesect(XLeft, YBottomLeft, XRight, YBottomRight, Surch.GetX(0), Surch.GetZ(0, Stage),
                            Surch.GetX(1), Surch.GetZ(1, Stage), ChX, ChY) Then
                        pointIdx += 1
                        XInt(CInt(pointIdx)) = ChX
                        ZInt(CInt(pointIdx)) = ChY
                        If pointIdx = 1 Then GoTo TwoPoints
                    End If

                    ' Fewer than two points were found, so the segment does not cross the slice
                    ' and adds no force.
                    Qy_StripLoad = 0
                    GoTo Finish
TwoPoints:
                    ' Both clip points are known. Their pressures are interpolated in X from end
                    ' 0, and the force is the trapezoid over the straight length between them.
                    If pointIdx = 1 Then
                        ' Example: with end 0 at X 0 carrying 10 and a gradient of 2, a clip point
                        ' at X 2 has pressure 14.
                        PressureInt(0) = Surch.GetStageZ(0, Stage) + dPdx * (XInt(0) - Surch.GetX(0))
                        PressureInt(1) = Surch.GetStageZ(0, Stage) + dPdx * (XInt(1) - Surch.GetX(0))
                        ' Example: points (2, 5) and (5, 9) are 5 apart. With pressures 14 and 20,
                        ' the force is 5 * 34 / 2 = 85.
                        LengthXInt = Math.Sqrt((XInt(1) - XInt(0)) ^ 2 + (ZInt(1) - ZInt(0)) ^ 2)
                        Qy_StripLoad = LengthXInt * (PressureInt(0) + PressureInt(1)) / 2
                    End If
                    'LINE LOAD
                End If
            End If
' Every path, including inactive or non-overlapping surcharges, comes here, so the factor is
' applied exactly once.
Finish:
            ' Example: a raw force of 75 with FL_Linear 1.5 returns 112.5.
            Return Qy_StripLoad * FL_Linear
        End Function
#End Region

    End Class


End Module
