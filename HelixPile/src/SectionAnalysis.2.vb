' Builds the sliced polygon geometry for concrete cross-sections and for the steel profiles
' embedded in them, and optionally seeds their reinforcement. Each builder fills x/y vertex
' arrays, applies any rotation and then any move to the member's centroid, and passes the arrays
' to a classPolygonSlice together with Area, a mesh spacing and the IncludeArmirozamov flag.
' Concrete shapes store their result in Me.Slice. Steel profiles go through SetPolyAllSteelBeams
' or SetPolySteelBeamPositioned, which dispatch on SteelSection.Type and write into a
' caller-supplied polygon. Interior C and H profiles are also cut as islands out of the extending
' polygon, which is Me.Slice in the four-argument dispatcher, so Me.Slice must be built before
' such beams are processed.
Partial Module SectionAnalysis
    ''' <summary>
    ''' SteelSection.Type codes as the section drawings read them (Graphics2D: I/H 0, pipe 1,
    ''' box 2, channel 3, the fifth shape 4).
    ''' </summary>
    Public Enum enSteelBeamTypes As Integer
        typeH = 0
        typePipe = 1
        typeHS = 2
        typeC = 3
        ''' <summary>
        ''' SetPolySteelBeamPositioned routes this code to SetPolyDoubleHbeam; any Type value
        ''' outside these five matches no Case and leaves the target polygon as it was.
        ''' </summary>
        typeDoubleH8 = 4
    End Enum

    Partial Public Class SectionState




#Region "SetState"
        ''' <summary>
        ''' Builds a regular polygon of Ns vertices around (centerX, centerY) and, when
        ''' DefineReinforcement is set, places circular bars and a circular shear link sized from
        ''' the polygon. All arguments are ByRef, so the caller's variables are passed by reference.
        ''' </summary>
        Public Sub SetFromOctagon( _
ByRef beam As SectionModule.ConcreteSection, _
ByRef diameter As Double, _
ByRef centerX As Double, _
ByRef centerY As Double, _
ByRef DefineReinforcement As Boolean, _
ByRef IncludeArmirozamov As Boolean _
)

            ' Mesh spacing scales with the overall size: diameter 600 with Divisions 20 gives 30.
            ' The same value is assigned again below, so the result does not depend on this line.
            Dim Delta_x As Double = diameter / Divisions
            Dim i As Int32
            Dim Ns As Int32
            Dim HelixRadius As Double

            ' The number of sides comes from a resource value, not from the caller, so every
            ' octagon call uses the same vertex count.
            Ns = BinaryResources.GetInt(19)

            HelixRadius = diameter / BinaryResources.GetDouble(11)

            Delta_x = diameter / Divisions

            Dim angle As Double
            ' Both arrays are sized from Ns, so each loop pass has its own slot.
            Dim AllBars_x(Ns - BinaryResources.GetInt(0)) As Double
            Dim AllBars_y(Ns - BinaryResources.GetInt(0)) As Double

            ' Vertices are spaced evenly in angle: each index i is scaled by the same resource
            ' factor and divided by Ns. This places the corners on a circle of radius HelixRadius.
            For i = BinaryResources.GetInt(1) To Ns - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                angle = (i * BinaryResources.GetInt(3)) * BinaryResources.GetDouble(10) / Ns
                AllBars_x(i) = centerX + HelixRadius * Math.Cos(angle)
                AllBars_y(i) = centerY + HelixRadius * Math.Sin(angle)
            Next


            ' Replaces any previous Me.Slice. Later calls such as SetPolySteelBeamPositioned add
            ' islands to this object.
            Me.Slice = New classPolygonSlice(AllBars_x, AllBars_y, Area, Delta_x, IncludeArmirozamov)

            If DefineReinforcement = True Then
                ' Reuses angle for a per-side angle that depends only on Ns, so RC changes when
                ' the side count changes.
                angle = BinaryResources.GetDouble(397) / Ns
                Dim RC As Double
                ' RC is the diameter multiplied by the cosine of part of that per-side angle. The
                ' bar ring and the shear link are both sized from RC rather than from the raw
                ' diameter.
                RC = diameter * Math.Cos(angle / BinaryResources.GetDouble(11))
                SetReinforcement_Circular(beam, BinaryResources.GetDouble(17) * RC, centerX, centerY)
                Dim cover As Double = BinaryResources.GetDouble(9)
                ' The link size starts from RC and is adjusted by the first bottom bar's
                ' CentreCoord, the first top bar's diameter and the shear bar's diameter, each
                ' weighted by cover. It reads bar data on beam, so it follows
                ' SetReinforcement_Circular.
                AddNewShearReinforcementCircular(RC - beam.RSbot(BinaryResources.GetInt(1)).CentreCoord * BinaryResources.GetDouble(11) * cover + beam.RStop(BinaryResources.GetInt(1)).Bar.Diameter * cover + beam.ShearRebar.Diameter * cover, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), beam.ShearRebar)
            End If

        End Sub

        ''' <summary>
        ''' Builds a circular outline and, when the hole fits inside it, an inner circle as an
        ''' island, then optionally adds circular bars and a link.
        ''' </summary>
        Public Sub SetFromCircleHollow( _
ByRef beam As SectionModule.ConcreteSection, _
ByRef diameter As Double, _
ByRef segments As Int32, _
ByRef centerX As Double, _
ByRef centerY As Double, _
ByRef DefineReinforcement As Boolean, _
 ByRef IncludeArmirozamov As Boolean, _
 ByRef holeDiameter As Double _
 )

            Dim Delta_x As Double = diameter / Divisions
            Dim i As Int32
            Dim Radius As Double
            Dim HoleRadius As Double

            Radius = diameter / BinaryResources.GetDouble(11)

            HoleRadius = holeDiameter / BinaryResources.GetDouble(11)

            ' Overwrites the caller's segments through ByRef, so the value passed in is ignored
            ' and the caller sees the resource count afterwards.
            segments = BinaryResources.GetInt(27)

            Dim angle As Double
            Dim x(segments - BinaryResources.GetInt(0)) As Double
            Dim y(segments - BinaryResources.GetInt(0)) As Double

            For i = BinaryResources.GetInt(1) To segments - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                angle = (i * BinaryResources.GetInt(3)) * BinaryResources.GetDouble(10) / segments
                x(i) = centerX + Radius * Math.Cos(angle)
                y(i) = centerY + Radius * Math.Sin(angle)
            Next
            ' The inner ring uses the same angles as the outer ring, so inner vertex i lies on the
            ' same radial line as outer vertex i.
            Dim Inner_x(segments - BinaryResources.GetInt(0)) As Double
            Dim Inner_y(segments - BinaryResources.GetInt(0)) As Double
            For i = BinaryResources.GetInt(1) To segments - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                angle = (i * BinaryResources.GetInt(3)) * BinaryResources.GetDouble(10) / segments
                Inner_x(i) = centerX + HoleRadius * Math.Cos(angle)
                Inner_y(i) = centerY + HoleRadius * Math.Sin(angle)
            Next

            ' This fixed resource spacing replaces the Divisions-based value before the slice is
            ' built, so the outer polygon does not depend on Divisions.
            Delta_x = BinaryResources.GetDouble(43)


            Me.Slice = New classPolygonSlice(x, y, Area, Delta_x, IncludeArmirozamov)

            ' The island is added only when HoleRadius is above the resource threshold and
            ' strictly below Radius. A hole as large as the outer circle, or larger, leaves the
            ' section solid.
            If HoleRadius > BinaryResources.GetDouble(8) And HoleRadius < Radius Then
                ' When the current spacing is at or below the threshold, the Divisions field is
                ' reset if it is too small and a spacing is derived from the diameter. The reset
                ' Divisions value stays on the object for later calls.
                If Me.Slice.SliceSpacing <= BinaryResources.GetDouble(8) Then
                    If Divisions <= BinaryResources.GetInt(1) Then Divisions = BinaryResources.GetInt(41)
                    Me.Slice.SliceSpacing = diameter / Divisions
                End If
                Me.Slice.SliceAngle = BinaryResources.GetDouble(17)
                ' SliceSpacing is set here whatever the branch above assigned, so the lasting
                ' effect of that branch is on Divisions.
                Me.Slice.SliceSpacing = BinaryResources.GetDouble(15)
                ' Adds the inner ring after the angle and spacing are set on the slice.
                Me.Slice.addIsland(Inner_x, Inner_y, IncludeArmirozamov)
            End If

            If DefineReinforcement = True Then
                ' Unlike the octagon, the bar ring uses Radius directly with no cosine reduction.
                SetReinforcement_Circular(beam, Radius, centerX, centerY)
                Dim cover As Double = BinaryResources.GetDouble(9)
                ' The link size starts from the full diameter and applies the same bar-based
                ' adjustments as the octagon.
                AddNewShearReinforcementCircular(diameter - beam.RSbot(BinaryResources.GetInt(1)).CentreCoord * BinaryResources.GetDouble(11) * cover + beam.RStop(BinaryResources.GetInt(1)).Bar.Diameter * cover + beam.ShearRebar.Diameter * cover, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), beam.ShearRebar)
            End If

        End Sub

        ''' <summary>
        ''' Builds a T outline with the flange at the top, then optionally places longitudinal bars
        ''' and shear links within the web width only.
        ''' </summary>
        Public Sub SetFromTsection( _
ByRef beam As SectionModule.ConcreteSection, _
ByRef bf As Double, _
ByRef hf As Double, _
ByRef h As Double, _
ByRef bw As Double, _
ByRef DefineReinforcement As Boolean, _
 ByRef IncludeArmirozamov As Boolean _
 )

            Dim Delta_x As Double = h / Divisions


            Dim x_pos As Double = bf / BinaryResources.GetDouble(11)
            Dim web_pos As Double = bw / BinaryResources.GetDouble(11)
            ' y_pos is the level of the flange underside. For example, h 500 and hf 120 put it at
            ' 380.
            Dim y_pos As Double = h - hf

            Dim x(BinaryResources.GetInt(19) - 1) As Double
            x(BinaryResources.GetInt(1)) = -x_pos
            x(BinaryResources.GetInt(0)) = x_pos
            x(BinaryResources.GetInt(3)) = x_pos
            x(BinaryResources.GetInt(2)) = web_pos
            x(BinaryResources.GetInt(15)) = web_pos
            x(BinaryResources.GetInt(16)) = -web_pos
            x(BinaryResources.GetInt(17)) = -web_pos
            x(BinaryResources.GetInt(18)) = -x_pos

            ' The two y entries indexed by GetInt(15) and GetInt(16) are never assigned, so they
            ' keep the Double default of 0. This puts the web's foot on y = 0 and the flange top
            ' at y = h.
            Dim y(BinaryResources.GetInt(19) - 1) As Double
            y(BinaryResources.GetInt(1)) = h
            y(BinaryResources.GetInt(0)) = h
            y(BinaryResources.GetInt(3)) = y_pos
            y(BinaryResources.GetInt(2)) = y_pos
            y(BinaryResources.GetInt(17)) = y_pos
            y(BinaryResources.GetInt(18)) = y_pos

            ' Mesh spacing here is h / Divisions, so it follows depth and not flange width.
            Me.Slice = New classPolygonSlice(x, y, Area, Delta_x, IncludeArmirozamov)

            Dim cover As Double = BinaryResources.GetDouble(9)
            If DefineReinforcement = True Then
                ' The bars are laid out in a rectangle of web half-width web_pos and height h, so
                ' the flange overhangs get no bars from this method.
                SetReinforcement_Rectangle(beam, web_pos, h, BinaryResources.GetDouble(8))
                PlaceMinimumReinforcement_Rectangle(beam, web_pos, h, BinaryResources.GetDouble(8))
                ' The shear-link calls come after the two placement calls and take their offset
                ' from the first bottom bar's CentreCoord multiplied by cover.
                AddNewShearReinforcementRectVertical(-web_pos, +web_pos, h, BinaryResources.GetDouble(8), beam.ShearRebar, beam.RSbot(BinaryResources.GetInt(1)).CentreCoord * cover)
                ' Internal stirrup legs are added only when HasStirrups is set and N_stirrup_legs
                ' equals the resource value. Their horizontal limits are web_pos scaled on each
                ' side of the centre.
                If HasStirrups = True And beam.N_stirrup_legs = BinaryResources.GetDouble(15) Then PositionInternalShearReinforcementLegs(beam, beam.RSbot(BinaryResources.GetInt(1)).CentreCoord * cover, -web_pos * BinaryResources.GetDouble(17), web_pos * BinaryResources.GetDouble(17), h, BinaryResources.GetDouble(8))
            End If

        End Sub
        ''' <summary>
        ''' Mirrors SetFromTsection with the flange at the bottom, with the same reinforcement steps
        ''' inside the web.
        ''' </summary>
        Public Sub SetFromReverseTsection( _
ByRef beam As SectionModule.ConcreteSection, _
ByRef bf As Double, _
ByRef hf As Double, _
ByRef h As Double, _
ByRef bw As Double, _
ByRef DefineReinforcement As Boolean, _
 ByRef IncludeArmirozamov As Boolean _
 )


            Dim Delta_x As Double = h / Divisions


            Dim x_pos As Double = bf / BinaryResources.GetDouble(11)
            Dim web_pos As Double = bw / BinaryResources.GetDouble(11)
            ' Here y_pos is the flange top, which equals hf, because the flange starts at the
            ' base.
            Dim y_pos As Double = hf

            Dim x(BinaryResources.GetInt(19) - 1) As Double
            x(BinaryResources.GetInt(1)) = -x_pos
            x(BinaryResources.GetInt(0)) = x_pos
            x(BinaryResources.GetInt(3)) = x_pos
            x(BinaryResources.GetInt(2)) = web_pos
            x(BinaryResources.GetInt(15)) = web_pos
            x(BinaryResources.GetInt(16)) = -web_pos
            x(BinaryResources.GetInt(17)) = -web_pos
            x(BinaryResources.GetInt(18)) = -x_pos

            ' The y entries indexed by GetInt(1) and GetInt(0) are left at 0, so the flange
            ' underside lies on y = 0 and the web rises to h.
            Dim y(BinaryResources.GetInt(19) - 1) As Double
            y(BinaryResources.GetInt(3)) = y_pos
            y(BinaryResources.GetInt(2)) = y_pos
            y(BinaryResources.GetInt(15)) = h
            y(BinaryResources.GetInt(16)) = h
            y(BinaryResources.GetInt(17)) = y_pos
            y(BinaryResources.GetInt(18)) = y_pos

            Me.Slice = New classPolygonSlice(x, y, Area, Delta_x, IncludeArmirozamov)

            If DefineReinforcement = True Then
                Dim cover As Double = BinaryResources.GetDouble(9)

                ' The bars are laid out over the full height h at web width, as in the upright T,
                ' and ignore the flange position.
                SetReinforcement_Rectangle(beam, web_pos, h, BinaryResources.GetDouble(8))
                PlaceMinimumReinforcement_Rectangle(beam, web_pos, h, BinaryResources.GetDouble(8))
                AddNewShearReinforcementRectVertical(-web_pos, +web_pos, h, BinaryResources.GetDouble(8), beam.ShearRebar, beam.RSbot(BinaryResources.GetInt(1)).CentreCoord * cover)
                If HasStirrups = True And beam.N_stirrup_legs = BinaryResources.GetDouble(15) Then PositionInternalShearReinforcementLegs(beam, beam.RSbot(BinaryResources.GetInt(1)).CentreCoord * cover, -web_pos * BinaryResources.GetDouble(17), web_pos * BinaryResources.GetDouble(17), h, BinaryResources.GetDouble(8))
            End If

        End Sub

        ''' <summary>
        ''' Builds an L-like outline with a web of width bf centred on x = 0 and a top flange
        ''' extending to one side. type3 chooses the side, and placeShVert controls the
        ''' reinforcement steps.
        ''' </summary>
        Public Sub SetFromGammaSection( _
                    ByRef beam As SectionModule.ConcreteSection, _
                    ByRef bw As Double, _
                    ByRef hf As Double, _
                    ByRef h As Double, _
                    ByRef bf As Double, _
                    ByRef type3 As Boolean, _
                    ByRef placeShVert As Boolean, _
                    ByRef DefineReinforcement As Boolean)


            Dim Delta_x As Double = h / Me.Divisions


            ' x_pos is the flange's far edge: the flange extra (bw − bf) added to the web
            ' half-width. In this shape bf is the web width and bw is the total width.
            Dim x_pos As Double = (bw - bf) + bf / BinaryResources.GetDouble(11)
            Dim web_pos As Double = bf / BinaryResources.GetDouble(11)
            Dim y_pos As Double = h - hf

            Dim x(BinaryResources.GetInt(17) - 1) As Double
            Dim y(BinaryResources.GetInt(17) - 1) As Double

            ' When type3 is False the flange runs toward positive x. The outline goes from the
            ' top-left web corner across the flange, down to y_pos, and back along the web to the
            ' base.
            If type3 = False Then
                x(BinaryResources.GetInt(1)) = -web_pos
                x(BinaryResources.GetInt(0)) = x_pos
                x(BinaryResources.GetInt(3)) = x_pos
                x(BinaryResources.GetInt(2)) = web_pos
                x(BinaryResources.GetInt(15)) = web_pos
                x(BinaryResources.GetInt(16)) = -web_pos

                y(BinaryResources.GetInt(1)) = h
                y(BinaryResources.GetInt(0)) = h
                y(BinaryResources.GetInt(3)) = y_pos
                y(BinaryResources.GetInt(2)) = y_pos
                y(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(8)
                y(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(8)
            Else
                ' This branch is the mirror image: the flange runs toward negative x, and the
                ' vertex order goes down the web before returning along the flange underside.
                x(BinaryResources.GetInt(1)) = -x_pos
                x(BinaryResources.GetInt(0)) = web_pos
                x(BinaryResources.GetInt(3)) = web_pos
                x(BinaryResources.GetInt(2)) = -web_pos
                x(BinaryResources.GetInt(15)) = -web_pos
                x(BinaryResources.GetInt(16)) = -x_pos

                y(BinaryResources.GetInt(1)) = h
                y(BinaryResources.GetInt(0)) = h
                y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8)
                y(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8)
                y(BinaryResources.GetInt(15)) = y_pos
                y(BinaryResources.GetInt(16)) = y_pos
            End If


            ' The callers pass the reinforcement flag as placeShVert and the reslice flag as
            ' DefineReinforcement, the order the other shapes take as DefineReinforcement and
            ' IncludeArmirozamov.
            Me.Slice = New classPolygonSlice(x, y, Me.Area, Delta_x, DefineReinforcement)


            ' Reinforcement follows placeShVert, not DefineReinforcement, and uses web_pos as the
            ' half-width, so the bars stay within the web.
            If placeShVert = True Then
                Dim cover As Double = BinaryResources.GetDouble(9)
                SetReinforcement_Rectangle(beam, web_pos, h, BinaryResources.GetDouble(8))
                PlaceMinimumReinforcement_Rectangle(beam, web_pos, h, BinaryResources.GetDouble(8))
                AddNewShearReinforcementRectVertical(-web_pos, +web_pos, h, BinaryResources.GetDouble(8), beam.ShearRebar, beam.RSbot(BinaryResources.GetInt(1)).CentreCoord * cover)
                If HasStirrups = True And beam.N_stirrup_legs = BinaryResources.GetDouble(15) Then PositionInternalShearReinforcementLegs(beam, beam.RSbot(BinaryResources.GetInt(1)).CentreCoord * cover, -web_pos * BinaryResources.GetDouble(17), web_pos * BinaryResources.GetDouble(17), h, BinaryResources.GetDouble(8))

            End If

        End Sub
#End Region

        ''' <summary>
        ''' Rebuilds the Slices list so that it holds one polygon per entry in bm.SteelBeams, in the
        ''' same order.
        ''' </summary>
        Public Sub SetPolyAllSteelBeams(ByRef bm As SectionModule.ConcreteSection, ByRef IncludeArmirozamov As Boolean)
            ' Clearing first keeps the list index in step with the beam index used as i below.
            Me.Slices.Clear()
            If bm.SteelBeams.Count <> 0 Then
                For i As Int32 = BinaryResources.GetInt(1) To bm.SteelBeams.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    Dim pol As New classPolygonSlice
                    ' A blank polygon is added before the builder runs. If the Type matches no
                    ' Case, the blank stays in the list.
                    Slices.Add(pol)
                    ' Slices(i) is a property argument passed ByRef, so VB writes the polygon the
                    ' builder assigns to p back into the list entry.
                    SetPolySteelBeamPositioned(bm, bm.SteelBeams(i), Slices(i), IncludeArmirozamov)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Dispatches one steel beam to its shape builder. Me.Slice serves as the polygon that
        ''' interior beams are cut from, and no extra rotation is applied.
        ''' </summary>
        Public Sub SetPolySteelBeamPositioned( _
      ByRef bm As SectionModule.ConcreteSection, _
            ByRef steelBeam As SectionModule.PositionedSteelBeam, _
            ByRef p As classPolygonSlice, _
              ByRef IncludeArmirozamov As Boolean)

            ' Type is compared against enSteelBeamTypes, so the integer codes in SteelSection.Type
            ' must match the enum values.
            Select Case steelBeam.SteelSection.Type
                Case enSteelBeamTypes.typeC
                    ' The C builder always takes a delta argument, so a neutral resource value is
                    ' passed here.
                    SetPolyCbeam(p, Slice, steelBeam, BinaryResources.GetDouble(9), IncludeArmirozamov, BinaryResources.GetDouble(8))
                Case enSteelBeamTypes.typeH
                    SetPolyHbeam(p, Slice, steelBeam, BinaryResources.GetDouble(9), IncludeArmirozamov)
                Case enSteelBeamTypes.typeHS
                    SetPolyHS(p, Slice, steelBeam, BinaryResources.GetDouble(9), IncludeArmirozamov)
                Case enSteelBeamTypes.typePipe
                    SetPolyPipe( _
                                p, Slice, steelBeam, BinaryResources.GetDouble(9), IncludeArmirozamov)

                Case enSteelBeamTypes.typeDoubleH8
                    SetPolyDoubleHbeam( _
                   p, Slice, steelBeam, BinaryResources.GetDouble(9), IncludeArmirozamov, BinaryResources.GetDouble(8))
            End Select


        End Sub
        ''' <summary>
        ''' Same dispatch as the overload above, but the caller chooses the polygon to cut islands
        ''' from and an extra rotation delta.
        ''' </summary>
        Public Sub SetPolySteelBeamPositioned( _
    ByRef bm As SectionModule.ConcreteSection, _
          ByRef steelBeam As SectionModule.PositionedSteelBeam, _
          ByRef p As classPolygonSlice, _
            ByRef IncludeArmirozamov As Boolean, _
            ByRef poly_extending As classPolygonSlice, _
 ByRef delta As Double)

            ' delta reaches every builder except the pipe, whose circular outline is computed
            ' without any rotation.
            Select Case steelBeam.SteelSection.Type
                Case enSteelBeamTypes.typeC
                    SetPolyCbeam(p, poly_extending, steelBeam, BinaryResources.GetDouble(9), IncludeArmirozamov, delta)
                Case enSteelBeamTypes.typeH
                    SetPolyHbeam(p, poly_extending, steelBeam, BinaryResources.GetDouble(9), IncludeArmirozamov, delta)
                Case enSteelBeamTypes.typeHS
                    SetPolyHS(p, poly_extending, steelBeam, BinaryResources.GetDouble(9), IncludeArmirozamov, delta)
                Case enSteelBeamTypes.typePipe
                    SetPolyPipe( _
                                p, poly_extending, steelBeam, BinaryResources.GetDouble(9), IncludeArmirozamov)

                Case enSteelBeamTypes.typeDoubleH8
                    SetPolyDoubleHbeam(p, poly_extending, steelBeam, BinaryResources.GetDouble(9), IncludeArmirozamov, delta)
            End Select

        End Sub


        ''' <summary>
        ''' Builds a channel outline of depth D and flange width bf, rotates it by Rotation plus
        ''' delta, optionally moves it to the centroid, stores it in p, and cuts it from
        ''' poly_extending for interior beams.
        ''' </summary>
        Public Sub SetPolyCbeam( _
                    ByRef p As classPolygonSlice, _
            ByRef poly_extending As classPolygonSlice, _
                    ByRef beam As SectionModule.PositionedSteelBeam, _
                    ByRef MeshSize As Double, _
                     ByRef IncludeArmirozamov As Boolean, _
         ByRef delta As Double)

            Dim x_pos(BinaryResources.GetInt(20) - 1) As Double
            Dim y_pos(BinaryResources.GetInt(20) - 1) As Double

            Dim Rpos As Double
            ' Rpos is the inner flange level, D reduced by the flange thickness, and RposOut is
            ' the outer level. Both use the same resource scale factor.
            Rpos = BinaryResources.GetDouble(17) * (beam.SteelSection.D - BinaryResources.GetDouble(11) * beam.SteelSection.tf)
            Dim RposOut As Double
            RposOut = BinaryResources.GetDouble(17) * beam.SteelSection.D


            ' Taken in assignment order, the vertices trace the bottom flange, the inner web face
            ' and the top flange. The web lies on the negative-x side, so the channel opens toward
            ' positive x before rotation.
            y_pos(BinaryResources.GetInt(1)) = -RposOut
            y_pos(BinaryResources.GetInt(0)) = -RposOut
            y_pos(BinaryResources.GetInt(3)) = -Rpos
            y_pos(BinaryResources.GetInt(2)) = -Rpos
            y_pos(BinaryResources.GetInt(15)) = Rpos
            y_pos(BinaryResources.GetInt(16)) = Rpos
            y_pos(BinaryResources.GetInt(17)) = RposOut
            y_pos(BinaryResources.GetInt(18)) = RposOut
            y_pos(BinaryResources.GetInt(19)) = y_pos(BinaryResources.GetInt(1))

            ' Rpos and RposOut are reused for x: the flange half-width, and the same value less
            ' tw, which marks the web's inner face.
            Rpos = beam.SteelSection.bf / BinaryResources.GetDouble(11)
            RposOut = Rpos - beam.SteelSection.tw


            ' The last vertex copies the first, so the outline is closed explicitly.
            x_pos(BinaryResources.GetInt(1)) = -Rpos
            x_pos(BinaryResources.GetInt(0)) = Rpos
            x_pos(BinaryResources.GetInt(3)) = Rpos
            x_pos(BinaryResources.GetInt(2)) = -RposOut
            x_pos(BinaryResources.GetInt(15)) = -RposOut
            x_pos(BinaryResources.GetInt(16)) = Rpos
            x_pos(BinaryResources.GetInt(17)) = Rpos
            x_pos(BinaryResources.GetInt(18)) = -Rpos
            x_pos(BinaryResources.GetInt(19)) = x_pos(BinaryResources.GetInt(1))


            Dim Size As Double
            Size = MeshSize
            ' The mesh spacing is capped by a fraction of the depth. If MeshSize were 20 and that
            ' fraction 15, the slice would use 15.
            Size = Math.Min(Size, beam.SteelSection.D / BinaryResources.GetDouble(88))

            Dim angle As Double
            ' Rotation is scaled by a resource ratio into the angle passed to
            ' Rotate_CoordinatesMult, and delta is added afterwards. The coordinates are rotated
            ' before any move, so the profile turns about the fixed rotation point rather than
            ' about its final position.
            angle = beam.SteelSection.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            angle = angle + delta
            If angle <> BinaryResources.GetDouble(8) Then
                GeometryHelpers.Rotate_CoordinatesMult(x_pos, y_pos, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), angle)
            End If

            ' Move_Coordinates runs only when CentroidX or CentroidY equals the resource value
            ' GetDouble(8). Each comparison is turned into 1 or 0 before the Or.
            If If(beam.CentroidX = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Or If(beam.CentroidY = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                GeometryHelpers.Move_Coordinates(x_pos, y_pos, beam.CentroidX, beam.CentroidY)
            End If

            ' p is reassigned through ByRef, so the caller's variable, or list entry, receives the
            ' new polygon.
            p = New classPolygonSlice(x_pos, y_pos, Area, Size, IncludeArmirozamov)

            ' The island uses the transformed coordinates, so the hole in the extending polygon
            ' matches the profile exactly.
            If beam.IsInterior = True Then
                poly_extending.addIsland(x_pos, y_pos, CBool(BinaryResources.GetInt(0)))
            End If
        End Sub

        ''' <summary>
        ''' Builds an I/H outline of depth D, flange width bf, web thickness tw and flange thickness
        ''' tf. It rotates only by the section's own Rotation.
        ''' </summary>
        Public Sub SetPolyHbeam( _
                    ByRef p As classPolygonSlice, _
            ByRef poly_extending As classPolygonSlice, _
               ByRef beam As SectionModule.PositionedSteelBeam, _
               ByRef MeshSize As Double, _
              ByRef IncludeArmirozamov As Boolean)

            Dim x_pos(BinaryResources.GetInt(24) - 1) As Double
            Dim y_pos(BinaryResources.GetInt(24) - 1) As Double

            Dim Rpos As Double
            ' As in the channel, Rpos is the inner flange level and RposOut is the outer fibre
            ' level.
            Rpos = BinaryResources.GetDouble(17) * (beam.SteelSection.D - BinaryResources.GetDouble(11) * beam.SteelSection.tf)
            Dim RposOut As Double
            RposOut = BinaryResources.GetDouble(17) * beam.SteelSection.D


            ' Traced in order, the points start at the bottom of the web's left face, go around
            ' the bottom flange, up the web's right face, around the top flange, and back down to
            ' the start.
            y_pos(BinaryResources.GetInt(1)) = -Rpos
            y_pos(BinaryResources.GetInt(0)) = -Rpos
            y_pos(BinaryResources.GetInt(3)) = -RposOut
            y_pos(BinaryResources.GetInt(2)) = -RposOut
            y_pos(BinaryResources.GetInt(15)) = -Rpos
            y_pos(BinaryResources.GetInt(16)) = -Rpos
            y_pos(BinaryResources.GetInt(17)) = Rpos
            y_pos(BinaryResources.GetInt(18)) = Rpos
            y_pos(BinaryResources.GetInt(19)) = RposOut
            y_pos(BinaryResources.GetInt(20)) = RposOut
            y_pos(BinaryResources.GetInt(21)) = Rpos
            y_pos(BinaryResources.GetInt(22)) = Rpos
            y_pos(BinaryResources.GetInt(23)) = y_pos(BinaryResources.GetInt(1))

            Rpos = beam.SteelSection.tw / BinaryResources.GetDouble(11)
            RposOut = beam.SteelSection.bf / BinaryResources.GetDouble(11)


            ' In this pass Rpos is the web half-thickness and RposOut is the flange half-width.
            x_pos(BinaryResources.GetInt(1)) = -Rpos
            x_pos(BinaryResources.GetInt(0)) = -RposOut
            x_pos(BinaryResources.GetInt(3)) = -RposOut
            x_pos(BinaryResources.GetInt(2)) = RposOut
            x_pos(BinaryResources.GetInt(15)) = RposOut
            x_pos(BinaryResources.GetInt(16)) = Rpos
            x_pos(BinaryResources.GetInt(17)) = Rpos
            x_pos(BinaryResources.GetInt(18)) = RposOut
            x_pos(BinaryResources.GetInt(19)) = RposOut
            x_pos(BinaryResources.GetInt(20)) = -RposOut
            x_pos(BinaryResources.GetInt(21)) = -RposOut
            x_pos(BinaryResources.GetInt(22)) = -Rpos
            x_pos(BinaryResources.GetInt(23)) = x_pos(BinaryResources.GetInt(1))


            Dim Size As Double
            Size = MeshSize
            Size = Math.Min(Size, beam.SteelSection.D / BinaryResources.GetDouble(88))


            ' Rotation is applied only when Rotation differs from the resource value. There is no
            ' delta in this overload.
            If beam.SteelSection.Rotation <> BinaryResources.GetDouble(8) Then
                Dim angle As Double
                angle = beam.SteelSection.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                GeometryHelpers.Rotate_CoordinatesMult(x_pos, y_pos, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), angle)
            End If

            If If(beam.CentroidX = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Or If(beam.CentroidY = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                GeometryHelpers.Move_Coordinates(x_pos, y_pos, beam.CentroidX, beam.CentroidY)
            End If


            p = New classPolygonSlice(x_pos, y_pos, Area, Size, IncludeArmirozamov)

            ' Interior beams are cut from poly_extending with the same coordinates that built p.
            If beam.IsInterior = True Then
                poly_extending.addIsland(x_pos, y_pos, CBool(BinaryResources.GetInt(0)))
            End If

        End Sub
        ''' <summary>
        ''' Same outline as the five-argument overload, but the angle always includes delta, so a
        ''' zero Rotation can still turn the profile.
        ''' </summary>
        Public Sub SetPolyHbeam( _
                    ByRef p As classPolygonSlice, _
            ByRef poly_extending As classPolygonSlice, _
               ByRef beam As SectionModule.PositionedSteelBeam, _
               ByRef MeshSize As Double, _
              ByRef IncludeArmirozamov As Boolean, _
              ByRef delta As Double)

            Dim x_pos(BinaryResources.GetInt(24) - 1) As Double
            Dim y_pos(BinaryResources.GetInt(24) - 1) As Double

            Dim Rpos As Double
            Rpos = BinaryResources.GetDouble(17) * (beam.SteelSection.D - BinaryResources.GetDouble(11) * beam.SteelSection.tf)
            Dim RposOut As Double
            RposOut = BinaryResources.GetDouble(17) * beam.SteelSection.D


            y_pos(BinaryResources.GetInt(1)) = -Rpos
            y_pos(BinaryResources.GetInt(0)) = -Rpos
            y_pos(BinaryResources.GetInt(3)) = -RposOut
            y_pos(BinaryResources.GetInt(2)) = -RposOut
            y_pos(BinaryResources.GetInt(15)) = -Rpos
            y_pos(BinaryResources.GetInt(16)) = -Rpos
            y_pos(BinaryResources.GetInt(17)) = Rpos
            y_pos(BinaryResources.GetInt(18)) = Rpos
            y_pos(BinaryResources.GetInt(19)) = RposOut
            y_pos(BinaryResources.GetInt(20)) = RposOut
            y_pos(BinaryResources.GetInt(21)) = Rpos
            y_pos(BinaryResources.GetInt(22)) = Rpos
            y_pos(BinaryResources.GetInt(23)) = y_pos(BinaryResources.GetInt(1))

            Rpos = beam.SteelSection.tw / BinaryResources.GetDouble(11)
            RposOut = beam.SteelSection.bf / BinaryResources.GetDouble(11)


            x_pos(BinaryResources.GetInt(1)) = -Rpos
            x_pos(BinaryResources.GetInt(0)) = -RposOut
            x_pos(BinaryResources.GetInt(3)) = -RposOut
            x_pos(BinaryResources.GetInt(2)) = RposOut
            x_pos(BinaryResources.GetInt(15)) = RposOut
            x_pos(BinaryResources.GetInt(16)) = Rpos
            x_pos(BinaryResources.GetInt(17)) = Rpos
            x_pos(BinaryResources.GetInt(18)) = RposOut
            x_pos(BinaryResources.GetInt(19)) = RposOut
            x_pos(BinaryResources.GetInt(20)) = -RposOut
            x_pos(BinaryResources.GetInt(21)) = -RposOut
            x_pos(BinaryResources.GetInt(22)) = -Rpos
            x_pos(BinaryResources.GetInt(23)) = x_pos(BinaryResources.GetInt(1))


            Dim Size As Double
            Size = MeshSize
            Size = Math.Min(Size, beam.SteelSection.D / BinaryResources.GetDouble(88))

            ' The combined angle is tested, so the rotation is skipped only when Rotation and
            ' delta together give the resource value.
            Dim angle As Double
            angle = beam.SteelSection.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            angle = angle + delta
            If angle <> BinaryResources.GetDouble(8) Then
                GeometryHelpers.Rotate_CoordinatesMult(x_pos, y_pos, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), angle)
            End If

            If If(beam.CentroidX = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Or If(beam.CentroidY = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                GeometryHelpers.Move_Coordinates(x_pos, y_pos, beam.CentroidX, beam.CentroidY)
            End If


            p = New classPolygonSlice(x_pos, y_pos, Area, Size, IncludeArmirozamov)

            If beam.IsInterior = True Then
                poly_extending.addIsland(x_pos, y_pos, CBool(BinaryResources.GetInt(0)))
            End If

        End Sub

        ''' <summary>
        ''' Builds a pipe as a ring: an outer polygon of Ns points on a circle and an inner polygon,
        ''' reduced by the wall thickness tP, added as an island of p. poly_extending and MeshSize
        ''' are not used.
        ''' </summary>
        Public Sub SetPolyPipe( _
         ByRef p As classPolygonSlice, _
ByRef poly_extending As classPolygonSlice, _
            ByRef beam As SectionModule.PositionedSteelBeam, _
               ByRef MeshSize As Double, _
              ByRef IncludeArmirozamov As Boolean)

            ' The builder treats D as the pipe's size and derives both the spacing and the circle
            ' radius from it.
            Dim PipeRadius As Double = beam.SteelSection.D
            Dim Delta_x As Double = PipeRadius / Divisions

            Dim HelixRadius As Double = PipeRadius / BinaryResources.GetDouble(11)

            Dim i As Int32
            Dim Ns As Int32

            ' The resource-based vertex count gives a finer ring than the octagon uses.
            Ns = BinaryResources.GetInt(81)

            Dim AllBars_x(Ns - BinaryResources.GetInt(0)) As Double
            Dim AllBars_y(Ns - BinaryResources.GetInt(0)) As Double
            Dim angle As Double


            For i = BinaryResources.GetInt(1) To Ns - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                angle = (i * BinaryResources.GetInt(3)) * BinaryResources.GetDouble(10) / Ns
                AllBars_x(i) = beam.CentroidX + HelixRadius * Math.Cos(angle)
                AllBars_y(i) = beam.CentroidY + HelixRadius * Math.Sin(angle)


            Next

            ' The outer ring is built directly around CentroidX and CentroidY, with no rotation or
            ' conditional move, since rotating a regular ring about its centre changes only where
            ' the vertices start.
            p = New classPolygonSlice(AllBars_x, AllBars_y, Area, Delta_x, IncludeArmirozamov)


            ' Taking tP off the radius gives the inner face. For example, a radius of 100 with tP
            ' 8 puts the bore at 92.
            HelixRadius = HelixRadius - beam.SteelSection.tP


            For i = BinaryResources.GetInt(1) To Ns - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                angle = (i * BinaryResources.GetInt(3)) * BinaryResources.GetDouble(10) / Ns
                AllBars_x(i) = beam.CentroidX + HelixRadius * Math.Cos(angle)
                AllBars_y(i) = beam.CentroidY + HelixRadius * Math.Sin(angle)

            Next

            ' The same arrays are refilled with the inner ring before this call, so the island has
            ' the same vertex count as the outer outline.
            p.addIsland(AllBars_x, AllBars_y, IncludeArmirozamov)

        End Sub

        ''' <summary>
        ''' Builds a rectangular hollow section bf wide and D deep: an outer rectangle and an inset
        ''' inner rectangle, both rotated by Rotation and shifted to the centroid, with the inner
        ''' one added to p as an island.
        ''' </summary>
        Public Sub SetPolyHS( _
       ByRef p As classPolygonSlice, _
ByRef poly_extending As classPolygonSlice, _
          ByRef beam As SectionModule.PositionedSteelBeam, _
             ByRef MeshSize As Double, _
            ByRef IncludeArmirozamov As Boolean)

            Dim radius As Double = beam.SteelSection.D
            Dim Delta_x As Double = radius / Me.Divisions

            Dim i As Int32

            ' Both rectangles share these arrays, which are filled in turn.
            Dim x(BinaryResources.GetInt(15) - 1) As Double
            Dim y(BinaryResources.GetInt(15) - 1) As Double

            x(BinaryResources.GetInt(1)) = -beam.SteelSection.bf / BinaryResources.GetDouble(11)
            x(BinaryResources.GetInt(0)) = beam.SteelSection.bf / BinaryResources.GetDouble(11)
            x(BinaryResources.GetInt(3)) = beam.SteelSection.bf / BinaryResources.GetDouble(11)
            x(BinaryResources.GetInt(2)) = -beam.SteelSection.bf / BinaryResources.GetDouble(11)

            y(BinaryResources.GetInt(1)) = beam.SteelSection.D / BinaryResources.GetDouble(11)
            y(BinaryResources.GetInt(0)) = beam.SteelSection.D / BinaryResources.GetDouble(11)
            y(BinaryResources.GetInt(3)) = -beam.SteelSection.D / BinaryResources.GetDouble(11)
            y(BinaryResources.GetInt(2)) = -beam.SteelSection.D / BinaryResources.GetDouble(11)

            Dim sinfi As Double

            ' sinfi holds the rotation angle and keeps the Double default of 0 when this branch is
            ' skipped. The inner rectangle reuses it below.
            If beam.SteelSection.Rotation <> BinaryResources.GetDouble(8) Then
                sinfi = beam.SteelSection.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                GeometryHelpers.Rotate_CoordinatesMult(x, y, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), sinfi)
            End If

            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(2) Step BinaryResources.GetInt(0)
                x(i) += beam.CentroidX
                y(i) += beam.CentroidY
            Next

            ' The outer polygon is built before the arrays are reset for the inner outline.
            p = New classPolygonSlice(x, y, Area, Delta_x, IncludeArmirozamov)


                ' The corners are reset to the unrotated, uncentred outline so that the inset can
                ' be applied along the section's own axes.
                x(BinaryResources.GetInt(1)) = -beam.SteelSection.bf / BinaryResources.GetDouble(11)
                x(BinaryResources.GetInt(0)) = beam.SteelSection.bf / BinaryResources.GetDouble(11)
                x(BinaryResources.GetInt(3)) = beam.SteelSection.bf / BinaryResources.GetDouble(11)
                x(BinaryResources.GetInt(2)) = -beam.SteelSection.bf / BinaryResources.GetDouble(11)

                y(BinaryResources.GetInt(1)) = beam.SteelSection.D / BinaryResources.GetDouble(11)
                y(BinaryResources.GetInt(0)) = beam.SteelSection.D / BinaryResources.GetDouble(11)
                y(BinaryResources.GetInt(3)) = -beam.SteelSection.D / BinaryResources.GetDouble(11)
                y(BinaryResources.GetInt(2)) = -beam.SteelSection.D / BinaryResources.GetDouble(11)
            ' Each corner moves tP toward the centre in both directions. A corner at (−100, 150)
            ' with tP = 8 moves to (−92, 142), so the wall is tP thick on every side.
            x(BinaryResources.GetInt(1)) += beam.SteelSection.tP
            x(BinaryResources.GetInt(0)) += -beam.SteelSection.tP
            x(BinaryResources.GetInt(3)) += -beam.SteelSection.tP
            x(BinaryResources.GetInt(2)) += beam.SteelSection.tP

            y(BinaryResources.GetInt(1)) += -beam.SteelSection.tP
            y(BinaryResources.GetInt(0)) += -beam.SteelSection.tP
            y(BinaryResources.GetInt(3)) += beam.SteelSection.tP
            y(BinaryResources.GetInt(2)) += beam.SteelSection.tP

            ' The inner outline is rotated by the same angle as the outer one, so both stay
            ' aligned.
            If sinfi <> BinaryResources.GetDouble(8) Then GeometryHelpers.Rotate_CoordinatesMult(x, y, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), sinfi)

            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(2) Step BinaryResources.GetInt(0)
                x(i) += beam.CentroidX
                y(i) += beam.CentroidY
            Next

            ' The inner rectangle is cut from p itself, making the section hollow. Nothing is
            ' added to poly_extending.
            p.addIsland(x, y, IncludeArmirozamov)


        End Sub

    End Class


End Module
