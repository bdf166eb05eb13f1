' Builds and draws the OpenGL geometry for a footing: the slab as a prism extruded from its
' outline, the rebar symbol sets, the piles, and the surrounding soil model. The shared lists
' SectionGraphics, SymbolGraphics and OutlineGraphics carry the geometry from the update methods
' to the render methods. updateSlabGraphics clears both slab lists before refilling them, while
' update3D and the rebar methods only append, so those two need that clearing to run first.
' update3dSOILGraphics refills OutlineGraphics, which renderSoilFemGraphics then draws, and the
' pile methods hand each pile's update and draw calls to its Element.
Imports OpenTK.Graphics.OpenGL

Partial Module FootingModule
    Partial Public Class Footing
        ''' <summary>
        ''' Renders a surrounding soil fem
        ''' </summary>
        ''' <param name="sectionIndex">Section index</param>
        Public Sub renderSoilFemGraphics(ByVal sectionIndex)
            ' When update3dSOILGraphics left OutlineGraphics empty because the section was not
            ' calculated, nothing is drawn.
            If OutlineGraphics.Count <> 0 Then
                For i1 As Integer = 0 To OutlineGraphics.Count - 1
                    ' The wireframe is drawn first, then the filled surface over it at full
                    ' opacity.
                    OutlineGraphics(i1).drawWire()
                    ' The extra client array is used only when results exist and the object has
                    ' texture coordinates; otherwise the plain fill path is taken.
                    If CountryLookup.DesignSections(sectionIndex).IsCalculated And IsNothing(OutlineGraphics(i1).texcoords) = False Then
                        ' The ArrayCap value comes from the resource lookup and is enabled just
                        ' for this fill call.
                        GL.EnableClientState(CType(BinaryResources.GetInt(3091), ArrayCap))
                        OutlineGraphics(i1).drawGraphicsOpacity(1)
                        ' Disabled right after the fill, so the outline objects drawn later in
                        ' this loop do not read a stale array.
                        GL.DisableClientState(CType(BinaryResources.GetInt(3091), ArrayCap))
                    Else
                        OutlineGraphics(i1).drawGraphicsOpacity(1)
                    End If

                Next
            End If

        End Sub
        ''' <summary>
        ''' Renders the graphics of all piles
        ''' </summary>
        Public Sub renderpilegraphics()
            For i1 = 0 To Piles.Count - 1
                ' Each pile element builds its own render data; drawing is done separately in
                ' drawpilegraphics.
                Piles(i1).Element.renderGraphics3D()
            Next
        End Sub
        ''' <summary>
        ''' Draws the graphics of all piles
        ''' </summary>
        Public Sub drawpilegraphics()
            For i1 = 0 To Piles.Count - 1
                Piles(i1).Element.drawGraphics3D()
            Next
        End Sub

        ''' <summary>
        ''' Updates the 3D representation of slab results. Used for graphics only.
        ''' </summary>
        ''' <param name="sectionIndex">Section index</param>
        ''' <param name="slabIndex">Slab index</param>
        ''' <param name="slabTypeIndex">Slab type index</param>
        ''' <param name="stressX">Normal stress, X Direction</param>
        ''' <param name="stressY">Normal stress, Y Direction</param>
        ''' <param name="momentX">Bending moment, X Direction</param>
        ''' <param name="momentY">Bending moment, Y direction</param>
        Public Sub updateSlabGraphics(ByVal sectionIndex, ByVal slabIndex, ByVal slabTypeIndex, ByVal stressX, ByVal stressY, ByVal momentX, ByVal momentY, ByVal scaleFactor)

            ' Both lists are cleared here because update3D and updateRebarSet3D only append to
            ' them.
            SectionGraphics.Clear()
            SymbolGraphics.Clear()
            ' For a section without results, the plain slab prism and its rebar are built instead
            ' of FE result graphics.
            If Not CountryLookup.DesignSections(sectionIndex).IsCalculated Then
                Dim z As Double = BinaryResources.GetDouble(8)
                ' en and fg are the scaled differences between the Y and X stresses and between
                ' the Y and X moments; they are handed to update3D.
                Dim en As Double = (stressY - stressX) * BinaryResources.GetDouble(241)
                Dim fg As Double = (momentY - momentX) * BinaryResources.GetDouble(241)
                update3D(z, en, fg)
                ' Rebar is added only on this uncalculated path, after the slab prism.
                updateSlabReinGraphics()
                Exit Sub
            End If

            ' Guards the slab index against the FeSlabs count; for an index at or past the end, no
            ' slab graphics are built and both lists stay empty.
            If FeSlabs.Count - slabIndex > 0 Then
                ' A positive ActiveLayer selects result colouring for that layer; zero or below
                ' shows only the mesh.
                If UnitConversions.ActiveLayer > 0 Then
                    Dim MWcalc = New FeModelImporter(BinaryResources.GetDouble(8), 0)
                    ' The importer converts the active layer's results, which are drawn on the
                    ' slab together with its shell coordinator entry.
                    FeSlabs(slabIndex).updateGraphics_Post(0, True, MWcalc.DeepfndTodEEPEXslabresults(UnitConversions.ActiveLayer), ShellCoordinators(slabIndex), False, BinaryResources.GetDouble(8), MWcalc)
                Else
                    FeSlabs(slabIndex).updateGraphics_Mesh(0, True)
                End If
            End If

        End Sub
        ''' <summary>
        ''' Appends one symbol object per placed rebar to SymbolGraphics, top sets first and bottom
        ''' sets second, each behind its own visibility flag.
        ''' </summary>
        Public Sub updateSlabReinGraphics()
            If ShowMainRebar Then
                For Each i1 In SlabStrips
                    For Each i2 In i1.Strips
                        updateRebarSet3D(i2.PlacedTop)
                    Next
                Next
            End If
            ' Bottom rebar is added independently, so with both flags on SymbolGraphics holds the
            ' top sets followed by the bottom sets.
            If ShowSecondaryRebar Then
                For Each i1 In SlabStrips
                    For Each i2 In i1.Strips
                        updateRebarSet3D(i2.PlacedBottom)
                    Next
                Next
            End If

        End Sub
        ''' <summary>
        ''' Updates the 3D graphics of the input rebar set
        ''' </summary>
        ''' <param name="rebarSet">Rebar Barset to be updated</param>
        Public Sub updateRebarSet3D(ByRef rebarSet As List(Of StripModel.PlacedRebar))
            ' Each placed rebar adds exactly one GraphicsObjectInt to SymbolGraphics, so the list
            ' grows by the size of rebarSet.
            For Each i1 In rebarSet
                Dim d1 = i1.Rebar
                CountryLookup.GeneralInfo()
                Dim x1 As New List(Of Double)
                Dim y1 As New List(Of Double)
                Dim z1 As New List(Of Double)
                ' The point coordinates are split into separate X, Y and Z lists.
                For Each i2 In i1.Points
                    x1.Add(i2.X)
                    y1.Add(i2.Y)
                    z1.Add(i2.Z)
                Next
                Dim j1 As New GraphicsObjectInt

                SymbolGraphics.Add(j1)
            Next
        End Sub
        ''' <summary>
        ''' Rebuilds OutlineGraphics with at most one soil object from DeformModels at modelIndex,
        ''' for renderSoilFemGraphics to draw.
        ''' </summary>
        Public Sub update3dSOILGraphics(ByVal sectionIndex, ByVal modelIndex, ByVal slabTypeIndex, ByVal stressX, ByVal stressY, ByVal momentX, ByVal momentY, ByVal scaleFactor)
            ' Cleared first, so a section without results leaves the list empty and nothing is
            ' rendered.
            OutlineGraphics.Clear()
            If CountryLookup.DesignSections(sectionIndex).IsCalculated Then

                ' GroupFlag chooses between the deformed soil shape, scaled by scaleFactor, and
                ' the undeformed one; both are sized by Width, Depth and Length2.
                If UnitConversions.GroupFlag Then
                    OutlineGraphics.Add(DeformModels(modelIndex).update3dDeform(Width, Depth, Length2, scaleFactor))
                Else
                    OutlineGraphics.Add(DeformModels(modelIndex).update3d(Width, Depth, Length2))
                End If
            End If
        End Sub
        ''' <summary>
        ''' Updates the graphics of the footing of the preanalysis model
        ''' </summary>
        ''' <param name="zMatch">Z-match value</param>
        Sub updatePreanalysisSlab(ByRef zMatch As Double)
            ' Builds a closed prism from the footing outline and replaces SectionGraphics with it
            ' as the only object.
            Dim a1 As New GraphicsObjectInt
            Dim x1(), y1() As Double
            ' GeneratePathPTS fills the outline X and Y arrays; their upper bound n sets every
            ' buffer size below.
            GeneratePathPTS(x1, y1, True, False)
            a1.renderingStyle = 0
            ' The vertex and colour buffers hold two rings of outline points: a top ring followed
            ' by a bottom ring.
            ReDim a1.vertices(BinaryResources.GetInt(17) * (x1.GetUpperBound(0) + 1) - 1)
            ReDim a1.Wirevertices(BinaryResources.GetInt(17) * (x1.GetUpperBound(0) + 1) - 1)
            ReDim a1.colors(BinaryResources.GetInt(17) * (x1.GetUpperBound(0) + 1) - 1)
            ReDim a1.Wirecolors(BinaryResources.GetInt(17) * (x1.GetUpperBound(0) + 1) - 1)
            ' The index buffer sizing covers the cap fans, one side block per outline edge, and
            ' the closing side block.
            ReDim a1.indices(BinaryResources.GetInt(23) * x1.GetUpperBound(0) + BinaryResources.GetInt(17) - 1)
            ReDim a1.Wireindices(BinaryResources.GetInt(17) * (x1.GetUpperBound(0) + 1) - 1)
            Dim a2 = 0
            ' The top ring sits at Thickness in the filled mesh, but the wire copy is placed at a
            ' scaled thickness shifted by zMatch.
            For i1 = 0 To x1.GetUpperBound(0)
                a1.vertices(a2) = x1(i1)
                a1.vertices(a2 + 1) = y1(i1)
                a1.vertices(a2 + BinaryResources.GetInt(3)) = Thickness
                a1.Wirevertices(a2) = x1(i1)
                a1.Wirevertices(a2 + 1) = y1(i1)
                a1.Wirevertices(a2 + BinaryResources.GetInt(3)) = BinaryResources.GetDouble(9) * Thickness + zMatch
                ' a2 is not reset after this loop, so the bottom ring is written directly after
                ' the top ring in the same arrays.
                a2 += BinaryResources.GetInt(2)
            Next
            ' The bottom ring uses a fixed resource elevation for the filled mesh and a resource
            ' value minus zMatch for the wire.
            For i1 = 0 To x1.GetUpperBound(0)
                a1.vertices(a2) = x1(i1)
                a1.vertices(a2 + 1) = y1(i1)
                a1.vertices(a2 + BinaryResources.GetInt(3)) = BinaryResources.GetFloat(20)
                a1.Wirevertices(a2) = x1(i1)
                a1.Wirevertices(a2 + 1) = y1(i1)
                a1.Wirevertices(a2 + BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) - zMatch
                a2 += BinaryResources.GetInt(2)
            Next
            ' Colours are written from slot 0 again, so both rings get the same LightGray.
            a2 = 0
            For i1 = 0 To x1.GetUpperBound(0)
                Dim j As Color = Drawing.Color.LightGray
                ' Each byte channel is divided by a resource divisor to give the colour component
                ' OpenGL expects.
                a1.colors(a2) = j.R / BinaryResources.GetDouble(669)
                a1.colors(a2 + 1) = j.G / BinaryResources.GetDouble(669)
                a1.colors(a2 + BinaryResources.GetInt(3)) = j.B / BinaryResources.GetDouble(669)
                a2 += BinaryResources.GetInt(2)
            Next
            For i1 = 0 To x1.GetUpperBound(0)
                Dim j As Color = Drawing.Color.LightGray
                a1.colors(a2) = j.R / BinaryResources.GetDouble(669)
                a1.colors(a2 + 1) = j.G / BinaryResources.GetDouble(669)
                a1.colors(a2 + BinaryResources.GetInt(3)) = j.B / BinaryResources.GetDouble(669)
                a2 += BinaryResources.GetInt(2)
            Next

            a2 = 0
            ' The cap fans need at least three outline points. With four points (n = 3) this loop
            ' writes 0,1,2 with 4,5,6, then 0,2,3 with 4,6,7: a top fan from vertex 0 and the same
            ' fan shifted onto the bottom ring.
            For i1 = 1 To x1.GetUpperBound(0) - 1
                a1.indices(a2) = 0
                a1.indices(a2 + 1) = i1
                a1.indices(a2 + BinaryResources.GetInt(3)) = i1 + 1
                a1.indices(a2 + BinaryResources.GetInt(2)) = x1.GetUpperBound(0) + 1 + 0
                a1.indices(a2 + BinaryResources.GetInt(15)) = x1.GetUpperBound(0) + 1 + i1
                a1.indices(a2 + BinaryResources.GetInt(16)) = x1.GetUpperBound(0) + 1 + i1 + 1
                a2 += BinaryResources.GetInt(17)
            Next
            ' One side block per edge between consecutive points. For n = 3 and i1 = 0 it writes
            ' 0,1,4,4,5,1, two triangles joining top edge 0–1 to the matching bottom edge.
            For i1 = 0 To x1.GetUpperBound(0) - 1
                a1.indices(a2) = i1
                a1.indices(a2 + 1) = i1 + 1
                a1.indices(a2 + BinaryResources.GetInt(3)) = x1.GetUpperBound(0) + 1 + i1
                a1.indices(a2 + BinaryResources.GetInt(2)) = x1.GetUpperBound(0) + 1 + i1
                a1.indices(a2 + BinaryResources.GetInt(15)) = x1.GetUpperBound(0) + 1 + i1 + 1
                a1.indices(a2 + BinaryResources.GetInt(16)) = i1 + 1
                a2 += BinaryResources.GetInt(17)
            Next

            ' Closes the side wall across the last edge back to point 0. For n = 3 it writes
            ' 0,3,4,4,7,3, which the loop above never covers.
            a1.indices(a2) = 0
            a1.indices(a2 + 1) = x1.GetUpperBound(0) - 1 + 1
            a1.indices(a2 + BinaryResources.GetInt(3)) = x1.GetUpperBound(0) + 1 + 0
            a1.indices(a2 + BinaryResources.GetInt(2)) = x1.GetUpperBound(0) + 1 + 0
            a1.indices(a2 + BinaryResources.GetInt(15)) = x1.GetUpperBound(0) + 1 + x1.GetUpperBound(0) - 1 + 1
            a1.indices(a2 + BinaryResources.GetInt(16)) = x1.GetUpperBound(0) - 1 + 1

            a2 = 0

            ' Each wire block pairs top edge i1 to i1+1 with a bottom-ring segment starting at
            ' n+i1+1, and adds a vertical from top i1 to bottom i1.
            For i1 = 0 To x1.GetUpperBound(0) - 1
                a1.Wireindices(a2) = i1
                a1.Wireindices(a2 + 1) = i1 + 1
                a1.Wireindices(a2 + BinaryResources.GetInt(3)) = x1.GetUpperBound(0) + i1 + 1
                a1.Wireindices(a2 + BinaryResources.GetInt(2)) = x1.GetUpperBound(0) + i1 + BinaryResources.GetInt(3)
                a1.Wireindices(a2 + BinaryResources.GetInt(15)) = i1
                a1.Wireindices(a2 + BinaryResources.GetInt(16)) = x1.GetUpperBound(0) + i1 + 1
                a2 += BinaryResources.GetInt(17)
            Next
            ' Closing wire block: top edge n back to 0, bottom edge 2n+1 back to n+1, and the
            ' vertical from top n to bottom 2n+1.
            a1.Wireindices(a2) = x1.GetUpperBound(0)
            a1.Wireindices(a2 + 1) = 0
            a1.Wireindices(a2 + BinaryResources.GetInt(3)) = x1.GetUpperBound(0) + x1.GetUpperBound(0) + 1
            a1.Wireindices(a2 + BinaryResources.GetInt(2)) = x1.GetUpperBound(0) + 1
            a1.Wireindices(a2 + BinaryResources.GetInt(15)) = x1.GetUpperBound(0)
            a1.Wireindices(a2 + BinaryResources.GetInt(16)) = x1.GetUpperBound(0) + x1.GetUpperBound(0) + 1


            a2 = 0
            ' Replaces any earlier section geometry, so only this preanalysis prism is shown.
            SectionGraphics.Clear()
            SectionGraphics.Add(a1)

        End Sub
        ''' <summary>
        ''' Updates the graphics of the footing pile model
        ''' </summary>
        ''' <param name="sectionIndex">Section Index</param>
        ''' <param name="deformed">Whether the deformed shape is drawn</param>
        Public Sub updatepilegraphics(ByVal sectionIndex, ByVal deformed, ByVal scale)
            ' Each pile is rebuilt either at its undeformed position or as its deformed shape
            ' scaled by scale for the given section.
            For i1 = 0 To Piles.Count - 1
                If deformed = False Then
                    ' The Z argument is Z minus itself, so the undeformed pile is built at a zero
                    ' Z offset.
                    Piles(i1).Element.updateGraphics3D(Piles(i1).Element.X, Piles(i1).Element.Y, Piles(i1).Element.Z - Piles(i1).Element.Z, 0)
                Else
                    Piles(i1).Element.updateGraphics3Ddeformed(Piles(i1).Element.X, Piles(i1).Element.Y, Piles(i1).Element.Z, scale, sectionIndex)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Updates the soil reactions of the piles after solving the footing pile model
        ''' </summary>
        ''' <param name="sectionIndex">Section index</param>
        ''' <param name="loadIndex">Load index</param>
        Public Sub updatepileresultsgraphics(ByVal sectionIndex, ByVal loadIndex)
            ' With no pile springs there are no soil reaction results, so the piles are left
            ' unchanged.
            If Not PileSprings.Count <= 0 Then
                For i1 = 0 To Piles.Count - 1
                    ' Every Y3D entry of this section's stress points is overwritten with the
                    ' pile's localY.
                    For i2 = 0 To Piles(i1).Element.MyRes.StressPoints(sectionIndex).Y3D.Count - 1
                        Piles(i1).Element.MyRes.StressPoints(sectionIndex).Y3D(i2) = Piles(i1).localY
                    Next
                    ' Reads the Lf value of the pile's last Li entry; a pile whose Li list is
                    ' empty would fail here.
                    Dim q1 As Double = Piles(i1).Element.MyPile.Li(Piles(i1).Element.MyPile.Li.Count - 1).Lf

                Next
            End If
        End Sub
        ''' <summary>
        ''' Updates the slab graphics
        ''' </summary>
        Public Sub update3D(ByRef zOffset As Double, ByRef rangeX As Double, ByRef rangeY As Double)
            ' Same prism construction as updatePreanalysisSlab, but the prism is moved by Width
            ' and Depth and raised by Length2 + BaseElevation, and it is appended to
            ' SectionGraphics without clearing it.
            Dim a1 As New GraphicsObjectInt
            Dim x1(), y1() As Double
            GeneratePathPTS(x1, y1, True, False)
            a1.renderingStyle = 0
            ' The buffer sizes match updatePreanalysisSlab, so the index layouts below line up the
            ' same way.
            ReDim a1.vertices(BinaryResources.GetInt(17) * (x1.GetUpperBound(0) + 1) - 1)
            ReDim a1.Wirevertices(BinaryResources.GetInt(17) * (x1.GetUpperBound(0) + 1) - 1)
            ReDim a1.colors(BinaryResources.GetInt(17) * (x1.GetUpperBound(0) + 1) - 1)
            ReDim a1.Wirecolors(BinaryResources.GetInt(17) * (x1.GetUpperBound(0) + 1) - 1)
            ReDim a1.indices(BinaryResources.GetInt(23) * x1.GetUpperBound(0) + BinaryResources.GetInt(17) - 1)
            ReDim a1.Wireindices(BinaryResources.GetInt(17) * (x1.GetUpperBound(0) + 1) - 1)
            Dim a2 As Integer = 0
            For i1 = 0 To x1.GetUpperBound(0)
                ' Every outline point is offset by Width in X and Depth in Y, which moves the
                ' whole slab without changing its shape.
                a1.vertices(a2) = x1(i1) + Me.Width
                a1.vertices(a2 + 1) = y1(i1) + Me.Depth
                ' The filled top ring sits at Thickness above the Length2 + BaseElevation base,
                ' while its wire copy uses the scaled thickness above the same base.
                a1.vertices(a2 + BinaryResources.GetInt(3)) = Thickness + Me.Length2 + Me.BaseElevation
                a1.Wirevertices(a2) = x1(i1) + Me.Width
                a1.Wirevertices(a2 + 1) = y1(i1) + Me.Depth
                a1.Wirevertices(a2 + BinaryResources.GetInt(3)) = BinaryResources.GetDouble(9) * Thickness + Me.Length2 + Me.BaseElevation
                a2 = a2 + BinaryResources.GetInt(2)
            Next
            ' The bottom ring puts the filled and wire copies at the same resource elevation on
            ' that base, so unlike the preanalysis slab, the bottom outline has no zMatch shift.
            For i1 = 0 To x1.GetUpperBound(0)
                a1.vertices(a2) = x1(i1) + Me.Width
                a1.vertices(a2 + 1) = y1(i1) + Me.Depth
                a1.vertices(a2 + BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) + Me.Length2 + Me.BaseElevation
                a1.Wirevertices(a2) = x1(i1) + Me.Width
                a1.Wirevertices(a2 + 1) = y1(i1) + Me.Depth
                a1.Wirevertices(a2 + BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) + Me.Length2 + Me.BaseElevation
                a2 = a2 + BinaryResources.GetInt(2)
            Next
            ' Both rings are coloured LightGray, filled again from slot 0.
            a2 = 0
            For i1 = 0 To x1.GetUpperBound(0)
                Dim j As Color = Color.LightGray
                a1.colors(a2) = j.R / BinaryResources.GetDouble(669)
                a1.colors(a2 + 1) = j.G / BinaryResources.GetDouble(669)
                a1.colors(a2 + BinaryResources.GetInt(3)) = j.B / BinaryResources.GetDouble(669)
                a2 = a2 + BinaryResources.GetInt(2)
            Next
            For i1 = 0 To x1.GetUpperBound(0)
                Dim j As Color = Color.LightGray
                a1.colors(a2) = j.R / BinaryResources.GetDouble(669)
                a1.colors(a2 + 1) = j.G / BinaryResources.GetDouble(669)
                a1.colors(a2 + BinaryResources.GetInt(3)) = j.B / BinaryResources.GetDouble(669)
                a2 = a2 + BinaryResources.GetInt(2)
            Next

            ' Cap fans from vertex 0, mirrored onto the bottom ring at offset n+1, as in
            ' updatePreanalysisSlab.
            a2 = 0
            For i1 = 1 To x1.GetUpperBound(0) - 1
                a1.indices(a2) = 0
                a1.indices(a2 + 1) = i1
                a1.indices(a2 + BinaryResources.GetInt(3)) = i1 + 1
                a1.indices(a2 + BinaryResources.GetInt(2)) = x1.GetUpperBound(0) + 1 + 0
                a1.indices(a2 + BinaryResources.GetInt(15)) = x1.GetUpperBound(0) + 1 + i1
                a1.indices(a2 + BinaryResources.GetInt(16)) = x1.GetUpperBound(0) + 1 + i1 + 1
                a2 = a2 + BinaryResources.GetInt(17)
            Next
            For i1 = 0 To x1.GetUpperBound(0) - 1
                a1.indices(a2) = i1
                a1.indices(a2 + 1) = i1 + 1
                a1.indices(a2 + BinaryResources.GetInt(3)) = x1.GetUpperBound(0) + 1 + i1
                a1.indices(a2 + BinaryResources.GetInt(2)) = x1.GetUpperBound(0) + 1 + i1
                a1.indices(a2 + BinaryResources.GetInt(15)) = x1.GetUpperBound(0) + 1 + i1 + 1
                a1.indices(a2 + BinaryResources.GetInt(16)) = i1 + 1
                a2 = a2 + BinaryResources.GetInt(17)
            Next

            ' Closing side block between the last point and point 0.
            a1.indices(a2) = 0
            a1.indices(a2 + 1) = x1.GetUpperBound(0) - 1 + 1
            a1.indices(a2 + BinaryResources.GetInt(3)) = x1.GetUpperBound(0) + 1 + 0
            a1.indices(a2 + BinaryResources.GetInt(2)) = x1.GetUpperBound(0) + 1 + 0
            a1.indices(a2 + BinaryResources.GetInt(15)) = x1.GetUpperBound(0) + 1 + x1.GetUpperBound(0) - 1 + 1
            a1.indices(a2 + BinaryResources.GetInt(16)) = x1.GetUpperBound(0) - 1 + 1

            a2 = 0

            ' Wire edges follow the same top edge, bottom segment and vertical pattern as the
            ' preanalysis slab.
            For i1 = 0 To x1.GetUpperBound(0) - 1
                a1.Wireindices(a2) = i1
                a1.Wireindices(a2 + 1) = i1 + 1
                a1.Wireindices(a2 + BinaryResources.GetInt(3)) = x1.GetUpperBound(0) + i1 + 1
                a1.Wireindices(a2 + BinaryResources.GetInt(2)) = x1.GetUpperBound(0) + i1 + BinaryResources.GetInt(3)
                a1.Wireindices(a2 + BinaryResources.GetInt(15)) = i1
                a1.Wireindices(a2 + BinaryResources.GetInt(16)) = x1.GetUpperBound(0) + i1 + 1
                a2 = a2 + BinaryResources.GetInt(17)
            Next
            a1.Wireindices(a2) = x1.GetUpperBound(0)
            a1.Wireindices(a2 + 1) = 0
            a1.Wireindices(a2 + BinaryResources.GetInt(3)) = x1.GetUpperBound(0) + x1.GetUpperBound(0) + 1
            a1.Wireindices(a2 + BinaryResources.GetInt(2)) = x1.GetUpperBound(0) + 1
            a1.Wireindices(a2 + BinaryResources.GetInt(15)) = x1.GetUpperBound(0)
            a1.Wireindices(a2 + BinaryResources.GetInt(16)) = x1.GetUpperBound(0) + x1.GetUpperBound(0) + 1
            a2 = 0
            ' Appended without clearing, so when updateSlabGraphics calls this right after
            ' clearing, it is the only section object.
            SectionGraphics.Add(a1)
        End Sub

    End Class


End Module
