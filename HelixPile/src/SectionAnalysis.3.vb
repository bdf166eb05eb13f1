Partial Module SectionAnalysis
    Partial Public Class SectionState
        'shapedata
        'reinforcement
        'reinforcement 3D
        'special lines

        Public Sub SetPolyHS(ByRef s As classPolygonSlice, ByRef ss As classPolygonSlice, ByRef IS1 As SectionModule.PositionedSteelBeam, ByRef d As Double,
                                    ByRef roundness As Boolean, ByRef rotationOffset As Double)
            ' Builds a hollow rectangular outline for a steel section. The outer rectangle comes
            ' from bf and D, is rotated and moved to the section centroid, and becomes a new
            ' classPolygonSlice in s. A second rectangle, offset by the plate thickness tP, goes
            ' through the same rotate-then-shift steps and is attached to s as an island. Because
            ' s is ByRef, the caller receives the newly built slice.
            Dim ms As Double = IS1.SteelSection.D
            ' The slice step handed to classPolygonSlice is the section depth D divided by the
            ' class member Divisions. A deeper section therefore gets a proportionally coarser
            ' step.
            Dim ps As Double = ms / Divisions
            Dim stepD As Double = IS1.SteelSection.D / BinaryResources.GetDouble(11)
            ps = ms / Divisions
            Dim qw As Integer
            ' Both arrays are sized from the same resource count, and the same index lookups
            ' address them, so tw(k) and ty(k) always describe the same vertex.
            Dim tw(BinaryResources.GetInt(15) - 1) As Double 'x
            Dim ty(BinaryResources.GetInt(15) - 1) As Double 'y

            ' The x values come from ±bf and the y values from ±D, each divided by the same
            ' resource divisor. This keeps the outline centred on the origin, so the rotation
            ' below turns it about its own centre.
            tw(BinaryResources.GetInt(1)) = IS1.SteelSection.bf / BinaryResources.GetDouble(11)
            tw(BinaryResources.GetInt(0)) = IS1.SteelSection.bf / BinaryResources.GetDouble(11)
            tw(BinaryResources.GetInt(3)) = -IS1.SteelSection.bf / BinaryResources.GetDouble(11)
            tw(BinaryResources.GetInt(2)) = -IS1.SteelSection.bf / BinaryResources.GetDouble(11)
            ty(BinaryResources.GetInt(1)) = IS1.SteelSection.D / BinaryResources.GetDouble(11)
            ty(BinaryResources.GetInt(0)) = IS1.SteelSection.D / BinaryResources.GetDouble(11)
            ty(BinaryResources.GetInt(3)) = -IS1.SteelSection.D / BinaryResources.GetDouble(11)
            ty(BinaryResources.GetInt(2)) = -IS1.SteelSection.D / BinaryResources.GetDouble(11)

            'apply 2 dimensional rotations
            Dim rotationAngle As Double = IS1.SteelSection.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) + rotationOffset
            Dim d3 As Double
            Dim d4 As Double
            ' The rotation call is skipped when the angle equals the comparison constant, which
            ' avoids a pass over the arrays that would change nothing.
            If rotationAngle <> BinaryResources.GetDouble(8) Then
                ' d3 and d4 are passed ByRef as the rotation centre. They are set immediately
                ' before each call, so each rotation starts from the same centre value.
                d3 = BinaryResources.GetDouble(8)
                d4 = BinaryResources.GetDouble(8)
                GeometryHelpers.Rotate_CoordinatesMult(tw, ty, d3, d4, rotationAngle)
            End If
            'apply coordinate shift
            For qw = BinaryResources.GetInt(1) To BinaryResources.GetInt(2)
                tw(qw) += IS1.CentroidX
                ty(qw) += IS1.CentroidY
            Next

            ' Area is the host object's member, and ps is the step computed above. Creating a new
            ' instance here replaces whatever slice the caller passed in.
            s = New classPolygonSlice(tw, ty, Area, ps, roundness)

            ' The coordinates must be rebuilt from scratch because the rotation and shift above
            ' changed tw and ty in place.
            tw(BinaryResources.GetInt(1)) = IS1.SteelSection.bf / BinaryResources.GetDouble(11)
            tw(BinaryResources.GetInt(0)) = IS1.SteelSection.bf / BinaryResources.GetDouble(11)
            tw(BinaryResources.GetInt(3)) = -IS1.SteelSection.bf / BinaryResources.GetDouble(11)
            tw(BinaryResources.GetInt(2)) = -IS1.SteelSection.bf / BinaryResources.GetDouble(11)
            ty(BinaryResources.GetInt(1)) = IS1.SteelSection.D / BinaryResources.GetDouble(11)
            ty(BinaryResources.GetInt(0)) = IS1.SteelSection.D / BinaryResources.GetDouble(11)
            ty(BinaryResources.GetInt(3)) = -IS1.SteelSection.D / BinaryResources.GetDouble(11)
            ty(BinaryResources.GetInt(2)) = -IS1.SteelSection.D / BinaryResources.GetDouble(11)
            ' Each inner coordinate is moved by the plate thickness tP. The inner outline
            ' therefore depends on tP being smaller than the outer extents.
            tw(BinaryResources.GetInt(1)) += -IS1.SteelSection.tP
            tw(BinaryResources.GetInt(0)) += -IS1.SteelSection.tP
            tw(BinaryResources.GetInt(3)) += IS1.SteelSection.tP
            tw(BinaryResources.GetInt(2)) += IS1.SteelSection.tP
            ty(BinaryResources.GetInt(1)) += -IS1.SteelSection.tP
            ty(BinaryResources.GetInt(0)) += IS1.SteelSection.tP
            ty(BinaryResources.GetInt(3)) += IS1.SteelSection.tP
            ty(BinaryResources.GetInt(2)) += -IS1.SteelSection.tP

            'apply 2 dimensional rotations
            If rotationAngle <> BinaryResources.GetDouble(8) Then
                d4 = BinaryResources.GetDouble(8)
                d3 = BinaryResources.GetDouble(8)
                GeometryHelpers.Rotate_CoordinatesMult(tw, ty, d4, d3, rotationAngle)
            End If
            'apply coordinate shift
            For qw = BinaryResources.GetInt(1) To BinaryResources.GetInt(2)
                tw(qw) += IS1.CentroidX
                ty(qw) += IS1.CentroidY
            Next

            ' The inner outline is added to the same slice object as an island, so s carries both
            ' outlines together.
            s.addIsland(tw, ty, roundness)
        End Sub

        ''' <summary>
        ''' Builds a closed outline for a section with two flanges from D, tf, bf and tw, using a
        ''' vertex list whose last point repeats the first. The outline is rotated, shifted to the
        ''' centroid and sliced with a step capped by the section depth. An inner rectangle built
        ''' from bf, tw and the first height value is then attached as an island.
        ''' </summary>
        Public Sub SetPolyDoubleHbeam(ByRef s As classPolygonSlice, ByRef ss As classPolygonSlice, ByRef IS1 As SectionModule.PositionedSteelBeam, ByRef d As Double,
                                      ByRef roundness As Boolean, ByRef rotationOffset As Double)
            Dim x(BinaryResources.GetInt(24) - 1) As Double
            Dim y(BinaryResources.GetInt(24) - 1) As Double
            Dim q As New Drawing2D.GraphicsPath
            Dim h0 As Double 'height half sides
            Dim b0 As Double 'width half sides
            Dim tt As Double 'top (wide)
            ' h0 and b0 first hold y extents: h0 is D reduced by tf, and b0 comes from D alone.
            ' They are reused for x extents below, so tt keeps the first h0 for the island height.
            h0 = BinaryResources.GetDouble(17) * (IS1.SteelSection.D - BinaryResources.GetDouble(11) * IS1.SteelSection.tf)
            b0 = BinaryResources.GetDouble(17) * IS1.SteelSection.D
            tt = h0
            y(BinaryResources.GetInt(1)) = -h0
            y(BinaryResources.GetInt(0)) = -h0
            y(BinaryResources.GetInt(3)) = -b0
            y(BinaryResources.GetInt(2)) = -b0
            y(BinaryResources.GetInt(15)) = -h0
            y(BinaryResources.GetInt(16)) = -h0
            y(BinaryResources.GetInt(17)) = h0
            y(BinaryResources.GetInt(18)) = h0
            y(BinaryResources.GetInt(19)) = b0
            y(BinaryResources.GetInt(20)) = b0
            y(BinaryResources.GetInt(21)) = h0
            y(BinaryResources.GetInt(22)) = h0
            ' The last vertex copies the first instead of recomputing it, so the outline stays
            ' closed even if the first vertex changes.
            y(BinaryResources.GetInt(23)) = y(BinaryResources.GetInt(1))
            ' From here on, h0 and b0 hold x extents built from tw and bf, and their y meanings
            ' are gone.
            h0 = IS1.SteelSection.tw / BinaryResources.GetDouble(11) + IS1.SteelSection.bf / BinaryResources.GetDouble(11)
            b0 = IS1.SteelSection.bf
            x(BinaryResources.GetInt(1)) = -h0
            x(BinaryResources.GetInt(0)) = -b0
            x(BinaryResources.GetInt(3)) = -b0
            x(BinaryResources.GetInt(2)) = b0
            x(BinaryResources.GetInt(15)) = b0
            x(BinaryResources.GetInt(16)) = h0
            x(BinaryResources.GetInt(17)) = h0
            x(BinaryResources.GetInt(18)) = b0
            x(BinaryResources.GetInt(19)) = b0
            x(BinaryResources.GetInt(20)) = -b0
            x(BinaryResources.GetInt(21)) = -b0
            x(BinaryResources.GetInt(22)) = -h0
            x(BinaryResources.GetInt(23)) = x(BinaryResources.GetInt(1))

            ' The step is the smaller of the caller's d and a fraction of D. For example, d = 10
            ' and D / constant = 4 give a step of 4, so deep sections are never sliced more
            ' coarsely than that fraction of their depth.
            Dim stepD As Double = d
            stepD = Math.Min(stepD, IS1.SteelSection.D / BinaryResources.GetDouble(88))

            'apply 2 dimensional rotations
            Dim rotationAngle As Double = IS1.SteelSection.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) + rotationOffset
            ' The rotation centre is passed directly as the resource constant, because the
            ' coordinates are still centred on the origin at this point.
            If rotationAngle <> BinaryResources.GetDouble(8) Then GeometryHelpers.Rotate_CoordinatesMult(x, y, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), rotationAngle)
            'apply coordinate shift
            If IS1.CentroidX <> BinaryResources.GetDouble(8) Or IS1.CentroidY <> BinaryResources.GetDouble(8) Then
                GeometryHelpers.Move_Coordinates(x, y, IS1.CentroidX, IS1.CentroidY)
            End If

            ' The step from Math.Min sets the slice resolution here. As in SetPolyHS, the ByRef s
            ' receives a new instance.
            s = New classPolygonSlice(x, y, Me.Area, stepD, roundness)

            Dim t(BinaryResources.GetInt(15) - 1) As Double 'x
            Dim u(BinaryResources.GetInt(15) - 1) As Double 'y
            ' b0 is reused again, this time as the island's x extent taken from bf and tw. tt
            ' supplies its y extent, as saved before h0 was overwritten.
            b0 = IS1.SteelSection.bf / BinaryResources.GetDouble(11) - IS1.SteelSection.tw / BinaryResources.GetDouble(11)
            u(BinaryResources.GetInt(1)) = -tt
            u(BinaryResources.GetInt(0)) = tt
            u(BinaryResources.GetInt(3)) = tt
            u(BinaryResources.GetInt(2)) = -tt
            t(BinaryResources.GetInt(1)) = -b0
            t(BinaryResources.GetInt(0)) = -b0
            t(BinaryResources.GetInt(3)) = b0
            t(BinaryResources.GetInt(2)) = b0
            s.addIsland(t, u, roundness)
        End Sub

        ''' <summary>
        ''' Reinforcement
        ''' </summary>
        ''' <param name="R"></param>
        ''' <remarks></remarks>
        Public Sub SetReinforcementFromTypes(ByRef R As SectionModule.ConcreteSection)
            ' Clears the main bar list, so Add_ calls made afterwards grow Rebars from an empty
            ' state. The R argument is not read.
            Reinforcement_Reset()
        End Sub
        ''' <summary>
        ''' Arguments are (h, b) here but (b, h, beta) in the four-argument overload. Callers must
        ''' match the order to the overload they pick. In this version bars are laid out
        ''' symmetrically about the origin: top and bottom run along y = ±b1, and the sides run
        ''' along x = ±h1.
        ''' </summary>
        Public Sub SetReinforcement_Rectangle(ByRef sv As SectionModule.ConcreteSection, ByRef h As Double, ByRef b As Double)
            ' The cover inset is taken from the first bottom layer's CentreCoord times a resource
            ' scale. RSbot must therefore have at least one element even though the loops below
            ' check it for Nothing.
            Dim beta As Double = sv.RSbot(BinaryResources.GetInt(1)).CentreCoord * BinaryResources.GetDouble(9)
            Dim h1 As Double = h - beta
            Dim b1 As Double = b - beta
            'reinforcement
            Dim n As Integer
            If sv.RStop IsNot Nothing Then
                ' Each top layer's Position2 is used as its bar count. Layers whose count is not
                ' above the threshold are skipped.
                For i = BinaryResources.GetInt(1) To sv.RStop.GetUpperBound(BinaryResources.GetInt(1))
                    n = sv.RStop(i).Position2
                    If n > BinaryResources.GetInt(0) Then
                        Add_ReinforcementLine(-h1, h1, b1, b1, sv.RStop(i).Bar, n, "", Rebars, BinaryResources.GetInt(1))
                    End If
                Next
            End If
            If sv.RSbot IsNot Nothing Then
                For i = BinaryResources.GetInt(1) To sv.RSbot.GetUpperBound(BinaryResources.GetInt(1))
                    n = sv.RSbot(i).Position2
                    If n > BinaryResources.GetInt(0) Then
                        Add_ReinforcementLine(-h1, h1, -b1, -b1, sv.RSbot(i).Bar, n, "", Rebars, BinaryResources.GetInt(1))
                    End If
                Next
            End If
            Dim h2 As Double
            If sv.RSleft IsNot Nothing Then
                ' Side layers span only the inner part of the side, starting h2 inside each
                ' corner. This keeps side bars from landing on the top and bottom corner bars.
                For i = BinaryResources.GetInt(1) To sv.RSleft.GetUpperBound(BinaryResources.GetInt(1))
                    n = sv.RSleft(i).Position2
                    If n > BinaryResources.GetInt(0) Then
                        ' h2 is one spacing along the side: b1 scaled by the constant, then
                        ' divided by the count plus a resource step. A larger count gives a
                        ' smaller spacing.
                        h2 = b1 * BinaryResources.GetDouble(11) / (n + BinaryResources.GetInt(0))
                        Add_ReinforcementLine(-h1, -h1, -b1 + h2, b1 - h2, sv.RSleft(i).Bar, n, "", Rebars, BinaryResources.GetInt(1))
                    ElseIf n = BinaryResources.GetInt(0) Then
                        Add_ReinforcementLine(-h1, -h1, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), sv.RSleft(i).Bar, n, "", Rebars, BinaryResources.GetInt(1))
                    End If
                Next
            End If
            If sv.RSright IsNot Nothing Then
                For i = BinaryResources.GetInt(1) To sv.RSright.GetUpperBound(BinaryResources.GetInt(1))
                    n = sv.RSright(i).Position2
                    If n > BinaryResources.GetInt(0) Then
                        h2 = b1 * BinaryResources.GetDouble(11) / (n + BinaryResources.GetInt(0))
                        Add_ReinforcementLine(h1, h1, -b1 + h2, b1 - h2, sv.RSright(i).Bar, n, "", Rebars, BinaryResources.GetInt(1))
                    ElseIf n = BinaryResources.GetInt(0) Then
                        Add_ReinforcementLine(h1, h1, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), sv.RSright(i).Bar, n, "", Rebars, BinaryResources.GetInt(1))
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' In this version the origin is at the bottom edge. Bottom bars sit beta plus their scaled
        ''' CentreCoord above it, top bars sit at h minus their scaled CentreCoord, and every layer
        ''' spans x from -b1 to b1.
        ''' </summary>
        Public Sub SetReinforcement_Rectangle(ByRef sv As SectionModule.ConcreteSection, ByRef b As Double, ByRef h As Double, ByRef beta As Double)
            Dim beta2 As Double = BinaryResources.GetDouble(9)
            ' h1 is only the first bottom layer's scaled cover, used to inset the x extent. Each
            ' layer's own y position is computed inside its loop.
            Dim h1 As Double = sv.RSbot(BinaryResources.GetInt(1)).CentreCoord * beta2
            Dim b1 As Double = b - h1
            Dim h2 As Double
            'reinforcement
            Dim n As Integer
            If sv.RStop IsNot Nothing Then
                For i = BinaryResources.GetInt(1) To sv.RStop.GetUpperBound(BinaryResources.GetInt(1))
                    n = sv.RStop(i).Position2
                    ' The y position is computed before the count check, so layers that are
                    ' skipped still update h2 but add nothing.
                    h2 = h - sv.RStop(i).CentreCoord * beta2
                    If n > BinaryResources.GetInt(0) Then
                        Add_ReinforcementLine(-b1, b1, h2, h2, sv.RStop(i).Bar, n, "", Rebars, BinaryResources.GetInt(1))
                    End If
                Next
            End If
            If sv.RSbot IsNot Nothing Then
                For i = BinaryResources.GetInt(1) To sv.RSbot.GetUpperBound(BinaryResources.GetInt(1))
                    n = sv.RSbot(i).Position2
                    h2 = beta + sv.RSbot(i).CentreCoord * beta2
                    If n > BinaryResources.GetInt(0) Then
                        Add_ReinforcementLine(-b1, b1, h2, h2, sv.RSbot(i).Bar, n, "", Rebars, BinaryResources.GetInt(1))
                    End If
                Next
            End If
            Dim l As Double
            Dim h3 As Double
            Dim hm3 As Double
            If sv.RSleft IsNot Nothing Then
                For i = BinaryResources.GetInt(1) To sv.RSleft.GetUpperBound(BinaryResources.GetInt(1))
                    n = sv.RSleft(i).Position2
                    If n > BinaryResources.GetInt(0) Then
                        ' The side spacing l comes from the depth between beta and h, divided by
                        ' the count plus a resource step. The first and last side bars therefore
                        ' sit one spacing inside the top and bottom.
                        l = (h - beta) * BinaryResources.GetDouble(11) / (n + BinaryResources.GetInt(0))
                        Add_ReinforcementLine(-b1, -b1, h - l, beta + l, sv.RSleft(i).Bar, n, "", Rebars, BinaryResources.GetInt(1))
                    ElseIf n = BinaryResources.GetInt(0) Then
                        ' hm3 and h3 are equal, so this single-bar branch stacks the layer at one
                        ' height derived from h + beta.
                        hm3 = BinaryResources.GetDouble(17) * (h + beta)
                        h3 = BinaryResources.GetDouble(17) * (h + beta)
                        Add_ReinforcementLine(-b1, -b1, hm3, h3, sv.RSleft(i).Bar, n, "", Rebars, BinaryResources.GetInt(1))
                    End If
                Next
            End If
            If sv.RSright IsNot Nothing Then
                For i = BinaryResources.GetInt(1) To sv.RSright.GetUpperBound(BinaryResources.GetInt(1))
                    n = sv.RSright(i).Position2
                    If n > BinaryResources.GetInt(0) Then
                        l = (h - beta) * BinaryResources.GetDouble(11) / (n + BinaryResources.GetInt(0))
                        h3 = h - l
                        hm3 = beta + l
                        Add_ReinforcementLine(b1, b1, h3, hm3, sv.RSright(i).Bar, n, "", Rebars, BinaryResources.GetInt(1))
                    ElseIf n = BinaryResources.GetInt(0) Then
                        hm3 = BinaryResources.GetDouble(17) * (h + beta)
                        h3 = BinaryResources.GetDouble(17) * (h + beta)
                        Add_ReinforcementLine(b1, b1, hm3, h3, sv.RSright(i).Bar, n, "", Rebars, BinaryResources.GetInt(1))
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Adds a minimum layer on whichever face is empty when the opposite face has bars. The
        ''' rebar comes from the lookup key passed to RebarFrom. The count and bar are written back
        ''' into sv, so later readers see the face as filled. Both RSbot and RStop must have a first
        ''' element.
        ''' </summary>
        Public Sub PlaceMinimumReinforcement_Rectangle(ByRef sv As SectionModule.ConcreteSection, ByRef b As Double, ByRef h As Double, ByRef beta As Double)
            Dim br As SlabDesign.Rebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "201")
            Dim beta2 As Double = BinaryResources.GetDouble(9)
            Dim h1 As Double = sv.RSbot(BinaryResources.GetInt(1)).CentreCoord * beta2
            Dim b1 As Double = b - h1
            ' At most one of the two branches can run per call. This one needs RStop's count above
            ' the constant, the next needs it equal, and this branch changes only RSbot.
            If sv.RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8) And sv.RStop(BinaryResources.GetInt(1)).Position2 > BinaryResources.GetDouble(8) Then
                sv.RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(11)
                sv.RSbot(BinaryResources.GetInt(1)).Bar = br
                ' The bar is placed at beta + h1, measured from the bottom edge as in the
                ' four-argument SetReinforcement_Rectangle.
                Add_ReinforcementLine(-b1, b1, beta + h1, beta + h1, sv.RSbot(BinaryResources.GetInt(1)).Bar, BinaryResources.GetInt(3), "", Rebars, BinaryResources.GetInt(1))
            End If
            If sv.RSbot(BinaryResources.GetInt(1)).Position2 > BinaryResources.GetDouble(8) And sv.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8) Then
                sv.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(11)
                sv.RStop(BinaryResources.GetInt(1)).Bar = br
                ' The top bar goes h1 below h, mirroring the bottom placement.
                Add_ReinforcementLine(-b1, b1, h - h1, h - h1, sv.RStop(BinaryResources.GetInt(1)).Bar, BinaryResources.GetInt(3), "", Rebars, BinaryResources.GetInt(1))
            End If
        End Sub
        ''' <summary>
        ''' This is the origin-centred counterpart of the overload above. Bars go at y = ±(h - h1),
        ''' and a different lookup key chooses the rebar. The same single-branch logic applies,
        ''' because the second test needs RStop's count equal to the constant while the first needed
        ''' it above.
        ''' </summary>
        Public Sub PlaceMinimumReinforcement_Rectangle(ByRef sv As SectionModule.ConcreteSection, ByRef b As Double, ByRef h As Double)
            Dim br As SlabDesign.Rebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "128")
            Dim beta2 As Double = BinaryResources.GetDouble(9)
            Dim h1 As Double = sv.RSbot(BinaryResources.GetInt(1)).CentreCoord * beta2
            Dim b1 As Double = b - h1
            Dim h2 As Double = h - h1
            If sv.RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8) And sv.RStop(BinaryResources.GetInt(1)).Position2 > BinaryResources.GetDouble(8) Then
                'insert rebars
                sv.RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(11)
                sv.RSbot(BinaryResources.GetInt(1)).Bar = br
                Add_ReinforcementLine(-b1, b1, -h2, -h2, sv.RSbot(BinaryResources.GetInt(1)).Bar, BinaryResources.GetInt(3), "", Rebars, BinaryResources.GetInt(1))
            End If
            If sv.RSbot(BinaryResources.GetInt(1)).Position2 > BinaryResources.GetDouble(8) And sv.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8) Then
                'insert rebars
                sv.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(11)
                sv.RStop(BinaryResources.GetInt(1)).Bar = br
                Add_ReinforcementLine(-b1, b1, h2, h2, sv.RStop(BinaryResources.GetInt(1)).Bar, BinaryResources.GetInt(3), "", Rebars, BinaryResources.GetInt(1))
            End If

        End Sub
        ''' <summary>
        ''' Lays prestressing tendons into SecondaryRebars instead of Rebars. rowsUP sets the count
        ''' for the two faces at y = ±b1, and rowsDP sets the count for the two sides at x = ±h1.
        ''' Every point takes its data from the same Tendon entry.
        ''' </summary>
        Public Sub SetReinforcement_PrestressSquare(ByRef sv As SectionModule.ConcreteSection, ByRef h As Double, ByRef b As Double, ByRef rowsUP As Integer, ByRef rowsDP As Integer, ByRef Tendon As RebarUnits.UnitEntry)
            ' bo is a resource constant used as a uniform inset from h and b.
            Dim bo As Double = BinaryResources.GetDouble(8)
            Dim h1 As Double = h - bo
            Dim b1 As Double = b - bo
            'reinforcement
            Dim n As Integer
            If rowsUP > BinaryResources.GetInt(1) Then
                n = rowsUP
                If n > BinaryResources.GetInt(0) Then
                    Add_PrestressedReinforcementLine(-h1, h1, b1, b1, Tendon, n, "", SecondaryRebars, BinaryResources.GetInt(1))
                End If
                If n > BinaryResources.GetInt(0) Then
                    Add_PrestressedReinforcementLine(-h1, h1, -b1, -b1, Tendon, n, "", SecondaryRebars, BinaryResources.GetInt(1))
                End If
            End If
            If rowsDP > BinaryResources.GetInt(1) Then
                Dim lp As Double
                n = rowsDP
                If n > BinaryResources.GetInt(0) Then
                    ' As in the rectangle layout, the side spacing lp keeps side tendons one
                    ' spacing inside the corners.
                    lp = b1 * BinaryResources.GetDouble(11) / (n + BinaryResources.GetInt(0))
                    Add_PrestressedReinforcementLine(-h1, -h1, -b1 + lp, b1 - lp, Tendon, n, "", SecondaryRebars, BinaryResources.GetInt(1))
                ElseIf n = BinaryResources.GetInt(0) Then
                    Add_PrestressedReinforcementLine(-h1, -h1, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Tendon, n, "", SecondaryRebars, BinaryResources.GetInt(1))
                End If
                If n > BinaryResources.GetInt(0) Then
                    lp = b1 * BinaryResources.GetDouble(11) / (n + BinaryResources.GetInt(0))
                    Add_PrestressedReinforcementLine(h1, h1, -b1 + lp, b1 - lp, Tendon, n, "", SecondaryRebars, BinaryResources.GetInt(1))
                ElseIf n = BinaryResources.GetInt(0) Then
                    Add_PrestressedReinforcementLine(h1, h1, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Tendon, n, "", SecondaryRebars, BinaryResources.GetInt(1))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only the main list is cleared, so SecondaryRebars keeps any tendons already added.
        ''' </summary>
        Public Sub Reinforcement_Reset()
            Rebars = Nothing
        End Sub
        ''' <summary>
        ''' Unpacks a ReinforcementLayer into the core overload and always appends to Rebars, using
        ''' the layer's Placement as the phase.
        ''' </summary>
        Public Sub Add_ReinforcementLine(ByRef li As SectionModule.ReinforcementLayer, ByRef dr As String)
            Add_ReinforcementLine(li.X1, li.X2, li.Y1, li.Y2, li.Bar, li.nBars, dr, Rebars, li.Placement)
        End Sub
        Public Sub Add_PrestressedReinforcementLine(ByRef li As SectionModule.ReinforcementLayer, ByRef dr As String, ByRef Tendon As RebarUnits.UnitEntry)
            Add_PrestressedReinforcementLine(li.X1, li.X2, li.Y1, li.Y2, Tendon, li.nBars, dr, SecondaryRebars, li.Placement)
        End Sub
        ''' <summary>
        ''' The target array is ByRef, so the caller's own array variable receives the grown array.
        ''' </summary>
        Public Sub Add_ReinforcementLine(ByRef li As SectionModule.ReinforcementLayer, ByRef dr As String, ByRef reinfo As RebarPoint())
            Add_ReinforcementLine(li.X1, li.X2, li.Y1, li.Y2, li.Bar, li.nBars, dr, reinfo, li.Placement)
        End Sub
        ''' <summary>
        ''' Appends n bars spaced along the segment from (x1, y1) to (x2, y2), growing reinfo in
        ''' place. reinfo must be ByRef because ReDim Preserve allocates a new array, and without
        ''' ByRef the caller would keep the old one. For example, an array with upper bound 3 and n
        ''' = 3 gives lf = 6, and the new bars go into slots 4 to 6.
        ''' </summary>
        Public Sub Add_ReinforcementLine(ByRef x1 As Double, ByRef x2 As Double, ByRef y1 As Double, ByRef y2 As Double, ByRef R As SlabDesign.Rebar, ByRef n As Integer, ByRef dr As String, ByRef reinfo As RebarPoint(), ByRef fase As Integer)
            Dim l0 As Integer = -1
            ' A Nothing array is treated as empty through l0 = -1, so the first call creates the
            ' array.
            If reinfo IsNot Nothing Then l0 = reinfo.GetUpperBound(BinaryResources.GetInt(1))
            Dim lf As Integer = l0 + n
            Dim ln As Integer
            ReDim Preserve reinfo(lf)
            ln = BinaryResources.GetInt(1)
            ' The guard keeps n - step positive, so the division below never hits zero.
            If n > BinaryResources.GetInt(0) Then
                For i = l0 + BinaryResources.GetInt(0) To lf
                    ln += BinaryResources.GetInt(0)
                    ' ln advances by the resource step on each pass. Each bar sits at the fraction
                    ' (ln - step) / (n - step) of the way along the segment, and Y uses the same
                    ' fraction so the bars stay on the line.
                    reinfo(i).X = x1 + (ln - BinaryResources.GetInt(0)) * (x2 - x1) / (n - BinaryResources.GetInt(0))
                    reinfo(i).Y = y1 + (ln - BinaryResources.GetInt(0)) * (y2 - y1) / (n - BinaryResources.GetInt(0))
                    reinfo(i).NodeMaterial = R
                    reinfo(i).Caption = dr
                    ' The phase value fase is stored in Index, so later code can tell which
                    ' placement each bar came from.
                    reinfo(i).Index = fase
                Next
            Else
                ' In this case a single bar is written at the start point into slot lf.
                reinfo(lf).X = x1
                reinfo(lf).Y = y1
                reinfo(lf).NodeMaterial = R
                reinfo(lf).Caption = dr
                reinfo(lf).Index = fase
            End If
        End Sub
        ''' <summary>
        ''' Works like Add_ReinforcementLine, but each point also records tendon data. NodeMaterial
        ''' takes Tendon.Section, Moment holds Tendon.Cost and Weight holds Tendon.Area, so readers
        ''' of these fields must know this mapping.
        ''' </summary>
        Public Sub Add_PrestressedReinforcementLine(ByRef x1 As Double, ByRef x2 As Double, ByRef y1 As Double, ByRef y2 As Double, ByRef Tendon As RebarUnits.UnitEntry, ByRef n As Integer, ByRef dr As String, ByRef reinfo As RebarPoint(), ByRef fase As Integer)
            Dim l0 As Integer = -1
            If reinfo IsNot Nothing Then l0 = reinfo.GetUpperBound(BinaryResources.GetInt(1))
            Dim lf As Integer = l0 + n
            Dim ln As Integer
            ReDim Preserve reinfo(lf)
            ln = BinaryResources.GetInt(1)
            If n > BinaryResources.GetInt(0) Then
                For i = l0 + BinaryResources.GetInt(0) To lf
                    ln += BinaryResources.GetInt(0)
                    reinfo(i).X = x1 + (ln - BinaryResources.GetInt(0)) * (x2 - x1) / (n - BinaryResources.GetInt(0))
                    reinfo(i).Y = y1 + (ln - BinaryResources.GetInt(0)) * (y2 - y1) / (n - BinaryResources.GetInt(0))
                    reinfo(i).NodeMaterial = Tendon.Section
                    reinfo(i).Moment = Tendon.Cost
                    reinfo(i).Weight = Tendon.Area
                    reinfo(i).Caption = dr
                    reinfo(i).Index = fase
                Next
            Else
                reinfo(lf).X = x1
                reinfo(lf).Y = y1
                reinfo(lf).NodeMaterial = Tendon.Section
                reinfo(lf).Moment = Tendon.Cost
                reinfo(lf).Weight = Tendon.Area
                reinfo(lf).Caption = dr
                reinfo(lf).Index = fase
            End If
        End Sub
        ''' <summary>
        ''' Places n bars on a circle of radius d centred at (x, y) and appends them to Me.Rebars.
        ''' Each bar's angle is l times a constant product divided by n, so the bars are evenly
        ''' spaced around the ring, and a larger n packs them closer.
        ''' </summary>
        Public Sub Add_CircularReinforcement(ByRef d As Double, ByRef x As Double, ByRef y As Double, ByRef n As Integer, ByRef R As SlabDesign.Rebar, ByRef dr As String, ByRef fase As Integer)
            Dim l0 As Integer = -1
            If Me.Rebars IsNot Nothing Then l0 = Me.Rebars.GetUpperBound(BinaryResources.GetInt(1))
            Dim lf As Integer = l0 + n
            Dim i As Integer
            ReDim Preserve Me.Rebars(lf)
            ' i starts at the old upper bound and is incremented before each write. The new bars
            ' therefore fill exactly the slots that ReDim Preserve added.
            i = l0
            For l = BinaryResources.GetInt(1) To n - BinaryResources.GetInt(0)
                i = i + BinaryResources.GetInt(0)
                Me.Rebars(i).X = x + d * Math.Cos(l * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / n)
                Me.Rebars(i).Y = y + d * Math.Sin(l * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / n)
                Me.Rebars(i).NodeMaterial = R
                Me.Rebars(i).Caption = dr
                Me.Rebars(i).Index = fase
            Next
        End Sub
        ''' <summary>
        ''' This is the ring layout for tendons. It writes to SecondaryRebars with the same Section,
        ''' Cost and Area mapping used in Add_PrestressedReinforcementLine.
        ''' </summary>
        Public Sub Add_CircularReinforcementPrestressed(ByRef d As Double, ByRef x As Double, ByRef y As Double, ByRef n As Integer, ByRef Tendon As RebarUnits.UnitEntry, ByRef dr As String, ByRef fase As Integer)
            Dim l0 As Integer = -1
            If Me.SecondaryRebars IsNot Nothing Then l0 = Me.SecondaryRebars.GetUpperBound(BinaryResources.GetInt(1))
            Dim lf As Integer = l0 + n
            Dim i As Integer
            ReDim Preserve Me.SecondaryRebars(lf)
            i = l0
            For l As Integer = BinaryResources.GetInt(1) To n - BinaryResources.GetInt(0)
                i = i + BinaryResources.GetInt(0)
                Me.SecondaryRebars(i).X = x + d * Math.Cos(l * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / n)
                Me.SecondaryRebars(i).Y = y + d * Math.Sin(l * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / n)
                Me.SecondaryRebars(i).NodeMaterial = Tendon.Section
                Me.SecondaryRebars(i).Moment = Tendon.Cost
                Me.SecondaryRebars(i).Weight = Tendon.Area
                Me.SecondaryRebars(i).Caption = dr
                Me.SecondaryRebars(i).Index = fase
            Next
        End Sub
        Public Sub Add_CircularReinforcement(ByRef li As SectionModule.ReinforcementLayer, ByRef dr As String)
            ' The layer's Radius gives the ring radius and (X1, Y1) gives its centre. X2 and Y2
            ' are not used for circular layers.
            Add_CircularReinforcement(li.Radius, li.X1, li.Y1, li.nBars, li.Bar, dr, li.Placement)
        End Sub
        Public Sub Add_PrestressedCircularReinforcement(ByRef li As SectionModule.ReinforcementLayer, ByRef dr As String, ByRef Tendon As RebarUnits.UnitEntry)
            ' This wrapper feeds the prestressed ring variant. The tendon comes from the argument,
            ' and the layer's Bar is ignored.
            Add_CircularReinforcementPrestressed(li.Radius, li.X1, li.Y1, li.nBars, Tendon, dr, li.Placement)
        End Sub
    End Class
End Module
