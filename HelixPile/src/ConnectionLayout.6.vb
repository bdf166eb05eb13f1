' Builds plan-view drawing outlines for the welds of a steel strut connection. The entry point
' that takes layout context works out a waler angle, a strut end node and a strut angle, then
' hands them to the main routine. That routine clears each strut weld's path, fills it with local
' points chosen by section type, orientation and weld side, and then rotates and translates each
' filled path into place. When the connection beam type lies in a middle range, it also builds
' four connector-weld outlines around a stub and anchors them at an offset strut end node. Each
' call of the main routine ends by handing base-plate welds to SetBasePlateWeldsAndPaths, so
' strut, connector and base-plate paths are rebuilt together.
Partial Module ConnectionLayout
    Partial Public Class ConnectionRegenerator

        ''' <summary>
        ''' Rebuilds the weld paths held by sup in place and returns nothing. SPAng is an angle in
        ''' radians, since it feeds Math.Cos and Math.Sin. DistanceFromStart, less a resource
        ''' constant, becomes the rotation applied to strut weld paths, and BasePoint is where those
        ''' paths are moved. Flat only affects connector-weld placement and the base-plate call.
        ''' OnePer.Span scales every section and weld dimension used here.
        ''' </summary>
        Public Shared Sub SetWeldDrawingPathsPlan(ByRef sup As SteelConnection, ByRef sp As StrutHelpers.Strut, ByRef SPAng As Double, Flat As Boolean, ByRef OnePer As ProjectInfoHelper.ProjectInfo2, ByRef DistanceFromStart As Double, ByRef BasePoint As NodeTools.Node, ByRef wA As WalerAnalysis.Waler, ByRef StartNode4 As NodeTools.Node, ByRef project As CountryLookup.ProjectModel)

            ' Clearing first means repeated calls rebuild the paths instead of appending to old
            ' ones. A weld whose side index matches no case below keeps an empty path.
            For Each item As Global.HelixPile.SteelConnection.Weld In sup.StrutWelds
                item.Path.Clear()
            Next
            ' Only strut section type 0 produces strut weld outlines. For any other type, every
            ' strut weld path stays empty going into the placement loop.
            Select Case sp.StrutSectionType
                Case 0
                    Dim spB As SteelBeamXml.SteelBeamSection
                    ' Connection beam type 0 takes the section from the project corner indexed by
                    ' the strut's SP_Index. Any other value uses the connection's own Beam and
                    ' overwrites IsFlat with resource integer 0, so the flat branch below is then
                    ' decided by that constant rather than by a stored flag.
                    If CBool(sup.ConnectionBeamType = 0) Then
                        spB = project.Corners(sp.SP_Index).BeamData
                    Else
                        spB = sup.Beam
                        spB.IsFlat = CBool(BinaryResources.GetInt(0))
                    End If
                    ' Section types 0 and 6 share one layout, and types 1 and 2 each have their
                    ' own. Any other section type adds no points.
                    Select Case spB.Type
                        Case 0, 6
                            ' In the flat orientation the outlines follow the section depth D.
                            ' Otherwise they follow the flange width bf.
                            If spB.IsFlat Then
                                ' h is the depth projected across the skewed strut and then
                                ' scaled. For example, D = 0.3, SPAng = π/3 (cosine 0.5) and Span
                                ' = 2 give h = 0.3 / 0.5 × 2 = 1.2. The division grows without
                                ' limit as SPAng nears a right angle.
                                Dim h As Double = spB.D / Math.Abs(Math.Cos(SPAng)) * OnePer.Span
                                ' ha is the same projection of the depth after removing a resource
                                ' multiple of the flange thickness tf. Only side indices 9 and 11
                                ' use it.
                                Dim ha As Double = (spB.D - BinaryResources.GetDouble(11) * spB.tf) / Math.Abs(Math.Cos(SPAng)) * OnePer.Span
                                For Each Leg As Global.HelixPile.SteelConnection.Weld In sup.StrutWelds
                                    ' t and tv resolve the weld throat along and across the strut.
                                    ' With Throat = 0.01, SPAng = π/3 and Span = 2, t = 0.01 and
                                    ' tv ≈ 0.0173. Because tv uses Sin without Abs, its sign
                                    ' follows SPAng, so the far edge shifts the other way for
                                    ' negative angles.
                                    Dim t As Double = Leg.Throat * Math.Abs(Math.Cos(SPAng)) * OnePer.Span
                                    Dim tv As Double = Leg.Throat * Math.Sin(SPAng) * OnePer.Span
                                    ' Sides 0, 10 and 4 yield four points each, and sides 7, 9, 11
                                    ' and 1 yield three. Any other side index adds nothing.
                                    Select Case Leg.SideIndex
                                        Case 0
                                            ' d1 widens the projected depth by a resource multiple
                                            ' of the throat, so the near edge extends past the
                                            ' member by the weld size. The far edge at X = t uses
                                            ' the unwidened h shifted by tv.
                                            Dim d1 = h + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            ' The near edge lies on the line X = resource constant
                                            ' 8, at the multiples 17 and 392 of d1. The last two
                                            ' points sit at X = t.
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - BinaryResources.GetDouble(17) * h})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + BinaryResources.GetDouble(17) * h})
                                        Case 7
                                            Dim d1 = h + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            ' Side 7 uses only the constant-392 side: from h out
                                            ' to the widened d1 on the near line, then across to
                                            ' the matching far point at X = t.
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * h})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - BinaryResources.GetDouble(17) * h})
                                        Case 9
                                            ' Sides 9 and 11 start from the reduced depth ha and
                                            ' subtract the throat term, so their outline steps
                                            ' inward from ha instead of outward.
                                            Dim d1 = ha - BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * ha})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - BinaryResources.GetDouble(17) * ha})
                                        Case 11
                                            Dim d1 = ha - BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            ' Side 11 is the constant-17 counterpart of side 9,
                                            ' ending at the far point offset by tv on the same
                                            ' side.
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * ha})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + BinaryResources.GetDouble(17) * ha})
                                        Case 1
                                            Dim d1 = h + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            ' Side 1 mirrors side 7 onto the constant-17
                                            ' multiplier, running from h out to d1 and across to X
                                            ' = t.
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * h})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + BinaryResources.GetDouble(17) * h})
                                        Case 10
                                            ' Sides 10 and 4 ignore the section depth. Their
                                            ' half-size comes from the weld length L scaled by
                                            ' Span and constant 17, and the far edge is the same
                                            ' band displaced by tv. With L = 0.2 and Span = 2, d2
                                            ' is 0.4 times constant 17.
                                            Dim d2 = Leg.L * OnePer.Span * BinaryResources.GetDouble(17)
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + d2})
                                        Case 4
                                            Dim d2 = Leg.L * OnePer.Span * BinaryResources.GetDouble(17)
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + d2})

                                    End Select
                                Next
                            Else
                                ' The non-flat orientation applies the same scheme with the
                                ' projected flange width in place of the depth.
                                Dim LFlange As Double = spB.bf / Math.Abs(Math.Cos(SPAng)) * OnePer.Span
                                For Each Leg As Global.HelixPile.SteelConnection.Weld In sup.StrutWelds
                                    Dim t As Double = Leg.Throat * Math.Abs(Math.Cos(SPAng)) * OnePer.Span
                                    Dim tv As Double = Leg.Throat * Math.Sin(SPAng) * OnePer.Span
                                    Select Case Leg.SideIndex
                                        Case 0
                                            ' For side 0, the near edge uses the flange width
                                            ' widened by the throat term, and the far edge uses
                                            ' the unwidened LFlange offset by tv.
                                            Dim d1 = LFlange + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - BinaryResources.GetDouble(17) * LFlange})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + BinaryResources.GetDouble(17) * LFlange})
                                        ' Case values read from BinaryResources are evaluated at
                                        ' run time, and VB tests Case clauses in order. If a
                                        ' resource value equals an earlier literal, the earlier
                                        ' clause wins and this clause is never reached for that
                                        ' side.
                                        Case 1, BinaryResources.GetInt(18)
                                            Dim d2 = Leg.L * OnePer.Span * BinaryResources.GetDouble(17)
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + d2})
                                        ' This side draws three points on the constant-17 side:
                                        ' from the widened d1 back to LFlange on the near line,
                                        ' then across to X = t.
                                        Case BinaryResources.GetInt(21)
                                            Dim d1 = LFlange + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * LFlange})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + BinaryResources.GetDouble(17) * LFlange})
                                        Case 4
                                            ' This side is the constant-392 counterpart of the
                                            ' previous one, from d1 back to LFlange and across to
                                            ' the far point.
                                            Dim d1 = LFlange + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * LFlange})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - BinaryResources.GetDouble(17) * LFlange})
                                    End Select
                                Next

                            End If
                        ' Section type 1 produces a path only for side index 0, using the
                        ' projected depth D. Welds on any other side keep the empty path left by
                        ' the initial clearing.
                        Case 1
                            Dim LFlange As Double = spB.D / Math.Abs(Math.Cos(SPAng)) * OnePer.Span
                            For Each Leg As Global.HelixPile.SteelConnection.Weld In sup.StrutWelds
                                If Leg.SideIndex = 0 Then
                                    ' d1 extends the projected depth by the throat term. The four
                                    ' points follow the same near-edge and far-edge pattern as
                                    ' side 0 of the type 0 and 6 layout.
                                    Dim d1 = LFlange + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                    Dim t As Double = Leg.Throat * Math.Abs(Math.Cos(SPAng)) * OnePer.Span
                                    Dim tv As Double = Leg.Throat * Math.Sin(SPAng) * OnePer.Span
                                    Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * d1})
                                    Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * d1})
                                    Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - BinaryResources.GetDouble(17) * LFlange})
                                    Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + BinaryResources.GetDouble(17) * LFlange})
                                End If
                            Next
                        ' Section type 2 follows the type 0 and 6 scheme. Here d1 is the projected
                        ' depth (flat) or projected flange width (non-flat), and d2 is either the
                        ' throat-widened extent or the length-based half-size.
                        Case 2
                            If spB.IsFlat Then
                                Dim d1 = spB.D / Math.Abs(Math.Cos(SPAng)) * OnePer.Span
                                For Each Leg As Global.HelixPile.SteelConnection.Weld In sup.StrutWelds
                                    Dim t As Double = Leg.Throat * Math.Abs(Math.Cos(SPAng)) * OnePer.Span
                                    Dim tv As Double = Leg.Throat * Math.Sin(SPAng) * OnePer.Span
                                    Select Case Leg.SideIndex
                                        Case 0
                                            Dim d2 = d1 + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - BinaryResources.GetDouble(17) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + BinaryResources.GetDouble(17) * d1})
                                        Case BinaryResources.GetInt(21)
                                            ' Both resource-valued sides and side 4 use the
                                            ' length-based band from L, so their outlines do not
                                            ' depend on the section size.
                                            Dim d2 = Leg.L * OnePer.Span * BinaryResources.GetDouble(17)
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + d2})
                                        Case 4
                                            Dim d2 = Leg.L * OnePer.Span * BinaryResources.GetDouble(17)
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + d2})
                                        Case 1
                                            Dim d2 = d1 + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            ' Side 1 starts at the unwidened d1 and steps out to
                                            ' d2, ending at the far point offset by tv on the same
                                            ' side.
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + BinaryResources.GetDouble(17) * d1})
                                        Case BinaryResources.GetInt(18)
                                            Dim d2 = d1 + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            ' This side is the constant-392 counterpart of side 1,
                                            ' running from d1 out to d2 and across to X = t.
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - BinaryResources.GetDouble(17) * d1})
                                    End Select
                                Next
                            Else
                                ' In the non-flat branch, d1 projects the flange width bf across
                                ' the strut before the per-side outlines are drawn.
                                Dim d1 = spB.bf / Math.Abs(Math.Cos(SPAng)) * OnePer.Span
                                For Each Leg As Global.HelixPile.SteelConnection.Weld In sup.StrutWelds
                                    Dim t As Double = Leg.Throat * Math.Abs(Math.Cos(SPAng)) * OnePer.Span
                                    Dim tv As Double = Leg.Throat * Math.Sin(SPAng) * OnePer.Span
                                    Select Case Leg.SideIndex
                                        Case 0
                                            Dim d2 = d1 + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - BinaryResources.GetDouble(17) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + BinaryResources.GetDouble(17) * d1})
                                        Case 1
                                            ' Here side 1 and the side from resource integer 18
                                            ' both use the length-based band. In the flat branch,
                                            ' by contrast, side 1 draws a three-point depth
                                            ' outline.
                                            Dim d2 = Leg.L * OnePer.Span * BinaryResources.GetDouble(17)
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + d2})
                                        Case BinaryResources.GetInt(18)
                                            Dim d2 = Leg.L * OnePer.Span * BinaryResources.GetDouble(17)
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + d2})
                                        Case 4
                                            ' Side 4 draws three points, from the widened d2 back
                                            ' to d1 on the constant-392 side, and then across to
                                            ' the far point.
                                            Dim d2 = d1 + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(392) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv - BinaryResources.GetDouble(17) * d1})
                                        Case BinaryResources.GetInt(21)
                                            Dim d2 = d1 + BinaryResources.GetDouble(11) * Leg.Throat * OnePer.Span
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * d2})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(17) * d1})
                                            Leg.Path.Add(New SlabReinforcement.SlabPoint With {.X = t, .Y = tv + BinaryResources.GetDouble(17) * d1})
                                    End Select
                                Next
                            End If

                    End Select
            End Select
            ' The rotation for every strut weld path is DistanceFromStart less resource constant
            ' 12. The Full entry point passes the waler angle in this position, so the value acts
            ' as an angle here.
            Dim Displace As Double = DistanceFromStart - BinaryResources.GetDouble(12)
            For Each weld As Global.HelixPile.SteelConnection.Weld In sup.StrutWelds
                ' Only paths with more points than resource integer 1 are rotated about the point
                ' (constant 8, constant 8) and then moved by BasePoint's coordinates. Rotating
                ' first turns each outline about that fixed local point; reversing the order would
                ' rotate already-translated points about it.
                If weld.Path.Count > BinaryResources.GetInt(1) Then
                    Call GeometryHelpers.Rotate_CoordinatesMult(weld.Path, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Displace)
                    SlabReinforcement.SlabPoint.MoveList(weld.Path, BasePoint.X, BasePoint.Y, BasePoint.Z)
                Else
                    Continue For
                End If
            Next

            ' Connector welds are cleared and rebuilt only when the connection beam type exceeds
            ' resource integer 1. They are filled only when the type is also below resource
            ' integer 3, so higher types end with an empty list, as do types handled by the Else.
            If sup.ConnectionBeamType > BinaryResources.GetInt(1) Then
                sup.ConnectorWelds.Clear()
                If sup.ConnectionBeamType < BinaryResources.GetInt(3) Then
                    Dim WP As New List(Of NodeTools.Node)
                    ' WP holds the strut's end nodes and is indexed below by resource integers 0
                    ' and 1. It must therefore contain enough entries for both indices.
                    WP = sp.GetStartEndNodes(BinaryResources.GetInt(1), project.Nodes, OnePer, project.Walers, CBool(BinaryResources.GetInt(1)), project, False, False)
                    ' DistForStub is how far the anchor node is moved from the chosen strut end
                    ' before the outlines are placed.
                    Dim DistForStub As Double = sup.ReturnDistanceForStub(OnePer, sp, project)
                    ' h is the strut plan width scaled by constant 17, and ha adds the connector
                    ' weld size. Each outline is therefore a band of width ConnectorWeld × Span
                    ' just outside h. With ConnectorWeld = 0.006 and Span = 2, ha exceeds h by
                    ' 0.012.
                    Dim h As Double = BinaryResources.GetDouble(17) * sp.PlanWidth(project)
                    Dim ha As Double = h + sup.ConnectorWeld * OnePer.Span
                    Dim L1 As Double = sup.Stub_L * OnePer.Span
                    ' L1 sets how far each outline runs in X, from constant 8 to L1. tv, the beam
                    ' web thickness scaled by Span and constant 17, gives the ±Z level of the
                    ' outlines.
                    Dim tv As Double = sup.Beam.tw * OnePer.Span * BinaryResources.GetDouble(17)

                    ' The four outlines are the same rectangle with different signs: d1 at +Y and
                    ' +Z, d2 at −Y and +Z, d3 at +Y and −Z, and d4 at −Y and −Z.
                    Dim d1 As New List(Of SlabReinforcement.SlabPoint)
                    d1.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = h, .Z = tv})
                    d1.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = ha, .Z = tv})
                    d1.Add(New SlabReinforcement.SlabPoint With {.X = L1, .Y = ha, .Z = tv})
                    d1.Add(New SlabReinforcement.SlabPoint With {.X = L1, .Y = h, .Z = tv})
                    Dim W1 As New Global.HelixPile.SteelConnection.Weld
                    W1.Path.AddRange(d1)

                    Dim d2 As New List(Of SlabReinforcement.SlabPoint)
                    d2.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -h, .Z = tv})
                    d2.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -ha, .Z = tv})
                    d2.Add(New SlabReinforcement.SlabPoint With {.X = L1, .Y = -ha, .Z = tv})
                    d2.Add(New SlabReinforcement.SlabPoint With {.X = L1, .Y = -h, .Z = tv})
                    Dim W2 As New Global.HelixPile.SteelConnection.Weld
                    W2.Path.AddRange(d2)

                    Dim d3 As New List(Of SlabReinforcement.SlabPoint)
                    d3.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = h, .Z = -tv})
                    d3.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = ha, .Z = -tv})
                    d3.Add(New SlabReinforcement.SlabPoint With {.X = L1, .Y = ha, .Z = -tv})
                    d3.Add(New SlabReinforcement.SlabPoint With {.X = L1, .Y = h, .Z = -tv})
                    Dim W3 As New Global.HelixPile.SteelConnection.Weld
                    W3.Path.AddRange(d3)

                    Dim d4 As New List(Of SlabReinforcement.SlabPoint)
                    d4.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -h, .Z = -tv})
                    d4.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -ha, .Z = -tv})
                    d4.Add(New SlabReinforcement.SlabPoint With {.X = L1, .Y = -ha, .Z = -tv})
                    d4.Add(New SlabReinforcement.SlabPoint With {.X = L1, .Y = -h, .Z = -tv})
                    Dim W4 As New Global.HelixPile.SteelConnection.Weld
                    W4.Path.AddRange(d4)
                    ' Adding W1 to W4 in this order fixes the sequence in which later readers of
                    ' ConnectorWelds see the four outlines.
                    sup.ConnectorWelds.Add(W1) : sup.ConnectorWelds.Add(W2) : sup.ConnectorWelds.Add(W3) : sup.ConnectorWelds.Add(W4)
                    Dim rat As Double
                    ' When Flat, the node at resource index 1 is passed first to FindAnglefromX
                    ' and is also the one offset and used as the anchor. Otherwise the index-0
                    ' node plays both roles, so the anchor always matches the node the angle is
                    ' measured from.
                    If Flat Then
                        rat = GeometryHelpers.FindAnglefromX(WP(BinaryResources.GetInt(1)), WP(BinaryResources.GetInt(0)))

                        ' OffSetNodeObj replaces the anchor in WP with a node moved DistForStub
                        ' along rat. The MoveList calls below read this replaced node, so the
                        ' replacement must come before the loop.
                        WP(BinaryResources.GetInt(1)) = (GeometryHelpers.OffSetNodeObj(WP(BinaryResources.GetInt(1)), DistForStub, rat, BinaryResources.GetDouble(8)))

                        For Each Wd In sup.ConnectorWelds
                            If Wd.Path.Count > BinaryResources.GetInt(1) Then
                                ' Each connector outline is turned by rat about the point
                                ' (constant 8, constant 8) before being moved onto the offset
                                ' anchor, the same rotate-then-move order used for strut welds.
                                GeometryHelpers.Rotate_CoordinatesMult(Wd.Path, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), rat)
                                SlabReinforcement.SlabPoint.MoveList(Wd.Path, WP(BinaryResources.GetInt(1)).X, WP(BinaryResources.GetInt(1)).Y, WP(BinaryResources.GetInt(1)).Z)
                            End If
                        Next
                    Else
                        ' In this non-flat branch, the angle is measured the other way and the
                        ' node at resource index 0 becomes the offset anchor.
                        rat = GeometryHelpers.FindAnglefromX(WP(BinaryResources.GetInt(0)), WP(BinaryResources.GetInt(1)))

                        WP(BinaryResources.GetInt(0)) = (GeometryHelpers.OffSetNodeObj(WP(BinaryResources.GetInt(0)), DistForStub, rat, BinaryResources.GetDouble(8)))

                        For Each Wd In sup.ConnectorWelds
                            If Wd.Path.Count > BinaryResources.GetInt(1) Then
                                GeometryHelpers.Rotate_CoordinatesMult(Wd.Path, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), rat)
                                ' The outlines are moved onto the offset index-0 node, which the
                                ' OffSetNodeObj call just above has already replaced.
                                SlabReinforcement.SlabPoint.MoveList(Wd.Path, WP(BinaryResources.GetInt(0)).X, WP(BinaryResources.GetInt(0)).Y, WP(BinaryResources.GetInt(0)).Z)
                            End If
                        Next
                    End If

                End If

            Else
                sup.ConnectorWelds.Clear()
            End If

            ' Base-plate welds are rebuilt on every call after the strut and connector welds. They
            ' receive the same DistanceFromStart value together with the project's design loads
            ' and bearing plates.
            Call SetBasePlateWeldsAndPaths(sup, sp, wA, project.DesignLoads, Flat, DistanceFromStart, OnePer, StartNode4, project.BearingPlates)


        End Sub
        ''' <summary>
        ''' Derives the inputs that SetWeldDrawingPathsPlan needs from layout context: a direction
        ''' angle from the waler's end nodes, a strut end node as the base point, and a strut angle
        ''' from the connection's AngHOR. It returns nothing; all path changes happen inside the
        ''' routine it calls.
        ''' </summary>
        Public Shared Sub SetWeldDrawingPathsPlanFull(ByRef sup As SteelConnection, ByRef sp As StrutHelpers.Strut, ByRef wA As WalerAnalysis.Waler, Flat As Boolean, ByRef onePer As ProjectInfoHelper.ProjectInfo2, ByRef TempWaleNodes As List(Of NodeTools.Node), ByRef AddNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef WallPerims As List(Of WallModel.WallPerimeter), ByRef WaleAttachments As List(Of WalerAnalysis.Waler), ByRef StartNode4 As NodeTools.Node, ByRef project As CountryLookup.ProjectModel)

            Dim WPSup As New List(Of NodeTools.Node)
            ' WPSup holds the waler's end nodes, built from the temporary wale nodes, added nodes,
            ' wall perimeters and attachments. Only the entries at resource indices 0 and 1 are
            ' read.
            WPSup = wA.GetStartEndNodes(TempWaleNodes, AddNodes, WallPerims, WaleAttachments, CBool(BinaryResources.GetInt(0)))

            sp.DistanceFromStartWaleNode(wA, Flat, TempWaleNodes, AddNodes, WallPerims, WaleAttachments, CBool(BinaryResources.GetInt(0)))
            ' rat is passed in the DistanceFromStart slot of SetWeldDrawingPathsPlan. There, less
            ' resource constant 12, it becomes the rotation of the strut weld paths and is also
            ' forwarded to the base-plate step.
            Dim rat As Double = GeometryHelpers.FindAnglefromX(WPSup(BinaryResources.GetInt(1)), WPSup(BinaryResources.GetInt(0)))

            Dim WPStand As New List(Of NodeTools.Node)
            ' WPStand takes its project information from CountryLookup.Project3D.GeneralInfo
            ' rather than from onePer, while the callee still scales lengths with onePer.
            WPStand = sp.GetStartEndNodes(BinaryResources.GetInt(1), TempWaleNodes, CountryLookup.Project3D.GeneralInfo, WaleAttachments, CBool(BinaryResources.GetInt(1)), project, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))

            ' AngleOfPlou scales AngHOR by constant 10 over constant 90. Because the callee feeds
            ' the result to Math.Cos and Math.Sin, it must come out in radians.
            Dim AngleOfPlou As Double = sup.AngHOR * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ' Flat picks which strut end node becomes BasePoint, using the same resource index
            ' that the callee's connector-weld branch uses for its anchor under the same flag.
            If Flat Then
                Call SetWeldDrawingPathsPlan(sup, sp, AngleOfPlou, Flat, onePer, rat, WPStand(BinaryResources.GetInt(1)), wA, StartNode4, project)
            Else
                Call SetWeldDrawingPathsPlan(sup, sp, AngleOfPlou, Flat, onePer, rat, WPStand(BinaryResources.GetInt(0)), wA, StartNode4, project)
            End If

        End Sub

    End Class

End Module
