' Builds and refreshes the 3D graphics of a footing (slab, reinforcing bars, soil mesh and piles),
' and sets defaults for a new footing's stage arrays and dimensions. The update methods append
' GraphicsObjectInt items to the footing's lists graphicObjectsSlab, graphicsObjectsSlabReinf and
' graphicObjects3dSoil, and the pile methods hand the work to each pile's MyPile object. While a
' design section is not yet calculated, the slab is a gray prism extruded from the outline that
' GeneratePathPTS returns, from z=0 up to thickness T. Once it is calculated, the cap and soil
' mesh results for the chosen stage supply the geometry, either deformed or as is. SetDefault
' sizes and resets the stage-indexed load and activity arrays and picks default dimensions.
Partial Module MOD_Footings
    Partial Public Class Footing

        'Properties that should depend on stage (loads  constraints and more).


        Public Sub renderpilegraphics()
            ' Hands each pile's rendering to its MyPile object, in list order.
            For j = 0 To Piles.Count - 1
                Piles(j).MyPile.renderGraphics3D()
            Next
        End Sub
        Public Sub drawpilegraphics()
            For j = 0 To Piles.Count - 1
                Piles(j).MyPile.drawGraphics3D()
            Next
        End Sub
        ''' <summary>
        ''' Rebuilds the slab graphics for design section currentDS at result stage currentStg. Both
        ''' slab lists are cleared first, which lets update3D and updateSlabReinGraphics simply
        ''' append to them.
        ''' </summary>
        Public Sub updateSlabGraphics(ByVal currentDS, ByVal currentStg, ByVal Lmax, ByVal xmin, ByVal xmax, ByVal ymin, ByVal ymax, ByVal deformscale)
            'currentstage corresponds to the index of the pilecap res
            Me.graphicObjectsSlab.Clear()
            Me.graphicsObjectsSlabReinf.Clear()
            ' DesignSections is indexed directly, so currentDS has to be a valid index into it.
            Dim DS As MOD_DesignSection.DesignSection = MOD_3D_Project.DesignSections(currentDS)
            If Not DS.IsCalculated Then
                'update slab transparent slab for areas      
                Dim wireoffset As Double = 0
                ' The offsets are 1% of the extent in x and y. For example, xmin=0 and xmax=12
                ' give xoffset=0.12. They are handed to update3D by reference.
                Dim xoffset As Double = (xmax - xmin) * 0.01
                Dim yoffset As Double = (ymax - ymin) * 0.01
                Me.update3D(wireoffset, xoffset, yoffset)
                ' Bars are added only in this uncalculated branch. Because of the Exit Sub and the
                ' earlier Clear, a calculated section shows the result mesh and no bars.
                updateSlabReinGraphics()
                Exit Sub
            End If

            'draw deformed or actual mesh
            If SlabDeformedMeshIsVisible Then
                ' CapMeshResults is indexed by stage, so currentStg must be within its count. The
                ' mesh is placed at (xg, yg, zg+z), and deformscale is passed only in the deformed
                ' branch.
                Me.graphicObjectsSlab.Add(Me.CapMeshResults(currentStg).update3dDeform(Me.T, 0, deformscale, Me.xg, Me.yg, Me.zg + Me.z))
            Else
                Me.graphicObjectsSlab.Add(Me.CapMeshResults(currentStg).update3d(Me.T, 0, Me.xg, Me.yg, Me.zg + Me.z))
            End If
        End Sub
        Public Sub updateSlabReinGraphics()
            ' The top and bottom flags are Footing-level shared settings, so they apply to every
            ' footing. Nothing is cleared here: bars are appended to graphicsObjectsSlabReinf, so
            ' callers clear that list first, as updateSlabGraphics does, or the bars accumulate on
            ' every call.
            If Footing.ShowTopReinforcementBars Then
                For Each ss In Me.SlabStrips
                    For Each SL In ss.Strips
                        updateRebarSet3D(SL.PlacedTop)
                    Next
                Next
            End If

            If Footing.ShowBottomReinforcementBars Then
                For Each ss In Me.SlabStrips
                    For Each SL In ss.Strips
                        updateRebarSet3D(SL.PlacedBottom)
                    Next
                Next
            End If
        End Sub
        ''' <summary>
        ''' Turns each placed bar into one GraphicsObjectInt built by createPolyCircle from the
        ''' bar's point path, colored DarkSlateGray. The list itself is only read.
        ''' </summary>
        Public Sub updateRebarSet3D(ByRef L As List(Of StripModel.PlacedRebar))
            Dim r As Double
            For Each R0 In L
                ' The size passed to createPolyCircle is the bar diameter multiplied by
                ' GeneralInfo.ConvDX.
                r = R0.Rebar.Diameter * MOD_3D_Project.GeneralInfo.ConvDX
                ' Three parallel lists keep X, Y and Z of the same point at the same index, which
                ' is the form createPolyCircle takes.
                Dim ccx As New List(Of Double), cxy As New List(Of Double), cxZ As New List(Of Double)
                Dim ND As SlabReinforcement.SlabPoint
                For Each ND In R0.Points
                    ccx.Add(ND.X) : cxy.Add(ND.Y) : cxZ.Add(ND.Z)
                Next
                Dim C3D As New GraphicsObjectInt
                C3D.createPolyCircle(r, ccx, cxy, cxZ, Drawing.Color.DarkSlateGray)
                Me.graphicsObjectsSlabReinf.Add(C3D)
            Next
        End Sub
        ''' <summary>
        ''' Follows the same pattern as updateSlabGraphics for the soil. Clearing first means an
        ''' uncalculated section ends with an empty soil list rather than stale meshes.
        ''' </summary>
        Public Sub update3dSOILGraphics(ByVal currentDS, ByVal currentStg, ByVal Lmax, ByVal xmin, ByVal xmax, ByVal ymin, ByVal ymax, ByVal deformscale)
            'currentstage corresponds to the index of the pilecap res
            Me.graphicObjects3dSoil.Clear()

            Dim DS As MOD_DesignSection.DesignSection = MOD_3D_Project.DesignSections(currentDS)
            If Not DS.IsCalculated Then
                Exit Sub
            End If

            If SlabDeformedMeshIsVisible Then
                ' soilMeshResults is also indexed by stage. Unlike the cap, its position uses zg
                ' without adding z.
                Me.graphicObjects3dSoil.Add(Me.soilMeshResults(currentStg).update3dDeform(Me.xg, Me.yg, Me.zg, deformscale))
            Else
                Me.graphicObjects3dSoil.Add(Me.soilMeshResults(currentStg).update3d(Me.xg, Me.yg, Me.zg))
            End If

        End Sub
        ''' <summary>
        ''' Builds the slab as a closed prism in local coordinates (no xg/yg/zg shift), with the top
        ''' face at z=T and the bottom at z=0. Vertices 0..n-1 form the top ring and n..2n-1 the
        ''' bottom ring, where n is the outline point count.
        ''' </summary>
        Public Sub updatePreanalysisSlab(ByRef wireoffset As Double)
            'Update graphic representation of slab in preanalysis case (Pre process mode)
            Dim G As New GraphicsObjectInt, pointsX(), pointsY() As Double
            ' GeneratePathPTS fills the outline arrays. Everything below assumes pointsX and
            ' pointsY have the same length.
            GeneratePathPTS(pointsX, pointsY, True, False)
            G.renderingStyle = 1 'patch type representation

            ' Each array holds 2n points of 3 values each. For example, a 4-point outline gives
            ' upper bound 23, i.e. 24 entries.
            ReDim G.vertices((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)
            ReDim G.Wirevertices((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)
            ReDim G.colors((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)
            ReDim G.Wirecolors((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)
            ' With UB=n-1, the triangles need 6(n-2) entries for the two fans, 6(n-1) for the side
            ' quads and 6 for the closing quad, 12*UB in all, which fits the 12*UB+6 entries
            ' allocated. The wire indices are 6n: three line segments per outline point.
            ReDim G.indices(pointsX.GetUpperBound(0) * 6 * 2 + 6 - 1) : ReDim G.Wireindices((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)

            Dim np As Integer = 0
            For i = 0 To pointsX.GetUpperBound(0)
                G.vertices(np) = pointsX(i) : G.vertices(np + 1) = pointsY(i) : G.vertices(np + 2) = Me.T
                ' The wire copy of the top sits wireoffset above the top face, and the bottom copy
                ' (next loop) sits wireoffset below the bottom face, so the edge lines stand just
                ' outside the shaded faces.
                G.Wirevertices(np) = pointsX(i) : G.Wirevertices(np + 1) = pointsY(i) : G.Wirevertices(np + 2) = 1.0 * Me.T + wireoffset
                np += 3
            Next
            For i = 0 To pointsX.GetUpperBound(0)
                G.vertices(np) = pointsX(i) : G.vertices(np + 1) = pointsY(i) : G.vertices(np + 2) = 0
                G.Wirevertices(np) = pointsX(i) : G.Wirevertices(np + 1) = pointsY(i) : G.Wirevertices(np + 2) = -wireoffset
                np += 3
            Next
            np = 0
            'set colors for slab ignore parameter colored by height
            For i = 0 To pointsX.GetUpperBound(0)
                Dim clr As Drawing.Color = Drawing.Color.LightGray
                ' Color channels are stored as fractions from 0 to 1, so each byte of the color is
                ' divided by 255.
                G.colors(np) = clr.R / 255 : G.colors(np + 1) = clr.G / 255 : G.colors(np + 2) = clr.B / 255
                np += 3
            Next
            For i = 0 To pointsX.GetUpperBound(0)
                Dim clr As Drawing.Color = Drawing.Color.LightGray
                G.colors(np) = clr.R / 255 : G.colors(np + 1) = clr.G / 255 : G.colors(np + 2) = clr.B / 255
                np += 3
            Next


            'define triangles
            np = 0
            ' Fan triangulation from point 0: (0,i,i+1) on the top ring and the same triangle on
            ' the bottom ring shifted by n. For 4 points this gives top (0,1,2),(0,2,3) and bottom
            ' (4,5,6),(4,6,7).
            For i = 1 To pointsX.GetUpperBound(0) - 1
                G.indices(np) = 0 : G.indices(np + 1) = i : G.indices(np + 2) = i + 1
                G.indices(np + 3) = (pointsX.GetUpperBound(0) + 1) : G.indices(np + 4) = (pointsX.GetUpperBound(0) + 1) + i : G.indices(np + 5) = (pointsX.GetUpperBound(0) + 1) + i + 1
                'top
                np += 6
            Next
            For i = 0 To pointsX.GetUpperBound(0) - 1
                ' Side walls: each edge from i to i+1 becomes two triangles joining the top and
                ' bottom rings. For 4 points, i=0 gives (0,1,4) and (4,5,1).
                G.indices(np) = i : G.indices(np + 1) = i + 1 : G.indices(np + 2) = (pointsX.GetUpperBound(0) + 1) + i
                G.indices(np + 3) = (pointsX.GetUpperBound(0) + 1) + i : G.indices(np + 4) = (pointsX.GetUpperBound(0) + 1) + i + 1 : G.indices(np + 5) = i + 1
                np += 6
            Next
            ' Closing wall between the last point and point 0, which the loop above stops short
            ' of. For 4 points it is (0,3,4) and (4,7,3).
            G.indices(np) = 0 : G.indices(np + 1) = pointsX.GetUpperBound(0) - 1 + 1 : G.indices(np + 2) = (pointsX.GetUpperBound(0) + 1) + 0
            G.indices(np + 3) = (pointsX.GetUpperBound(0) + 1) + 0 : G.indices(np + 4) = (pointsX.GetUpperBound(0) + 1) + (pointsX.GetUpperBound(0) - 1 + 1) : G.indices(np + 5) = pointsX.GetUpperBound(0) - 1 + 1
            'both planes are now defined  


            np = 0
            For i = 0 To pointsX.GetUpperBound(0) - 1
                ' Each outline point adds three segments as index pairs: top edge (i,i+1), bottom
                ' edge (n+i,n+i+1) and vertical edge (i,n+i), since UB+i+1 equals n+i.
                G.Wireindices(np) = i : G.Wireindices(np + 1) = i + 1
                G.Wireindices(np + 2) = (pointsX.GetUpperBound(0) + i + 1) : G.Wireindices(np + 3) = (pointsX.GetUpperBound(0) + i + 2)
                G.Wireindices(np + 4) = i : G.Wireindices(np + 5) = (pointsX.GetUpperBound(0) + i + 1)


                'top
                np += 6
            Next
            ' Closing segments for the last point: top (UB,0), bottom (n+UB,n) and vertical
            ' (UB,n+UB). For 4 points these are (3,0),(7,4),(3,7).
            G.Wireindices(np) = pointsX.GetUpperBound(0)
            G.Wireindices(np + 1) = 0
            G.Wireindices(np + 2) = pointsX.GetUpperBound(0) + pointsX.GetUpperBound(0) + 1
            G.Wireindices(np + 3) = pointsX.GetUpperBound(0) + 1
            G.Wireindices(np + 4) = pointsX.GetUpperBound(0)
            G.Wireindices(np + 5) = pointsX.GetUpperBound(0) + pointsX.GetUpperBound(0) + 1

            np = 0
            'both planes are now defined  
            Me.graphicObjectsSlab.Clear()
            Me.graphicObjectsSlab.Add(G)

        End Sub
        ''' <summary>
        ''' The undeformed call passes a fixed 0 as its last argument and no stage. The deformed
        ''' call passes scale and the stage ist. Each pile is positioned at its MyPile X, Y and Z().
        ''' </summary>
        Public Sub updatepilegraphics(ByVal ist, ByVal deformed, ByVal scale)


            For ipile = 0 To Piles.Count - 1
                If deformed = False Then
                    Piles(ipile).MyPile.updateGraphics3D(Piles(ipile).MyPile.X, Piles(ipile).MyPile.Y, Piles(ipile).MyPile.Z(), 0)
                Else
                    Piles(ipile).MyPile.updateGraphics3Ddeformed(Piles(ipile).MyPile.X, Piles(ipile).MyPile.Y, Piles(ipile).MyPile.Z(), scale, ist)
                End If
            Next
        End Sub
        Public Sub updatepileresultsgraphics(ByVal ist, ByVal ids)
            ' Pile result plots are built only when the cap mesh has results; otherwise the method
            ' does nothing.
            If Me.CapMeshResults.Count > 0 Then

                For ipile = 0 To Piles.Count - 1
                    'update local piles references if required
                    For j = 0 To Piles(ipile).MyPile.MyRes.StressPoints(ist).Y3D.Count - 1
                        Piles(ipile).MyPile.MyRes.StressPoints(ist).Y3D(j) = Piles(ipile).localY
                    Next
                    ' The reference height is 30% of the Lf of the last entry in the pile's Li
                    ' list; for example, Lf=20 gives 6. Li must therefore not be empty.
                    Dim midleheight As Double = 0.3 * Piles(ipile).MyPile.MyPile.Li(Piles(ipile).MyPile.MyPile.Li.Count - 1).Lf
                    'update results in 3d CTC case
                    renderPlotMQdx(Piles(ipile).MyPile.MyRes.StressPoints(ist).X3D, Piles(ipile).MyPile.MyRes.StressPoints(ist).Y3D, Piles(ipile).MyPile.MyRes.StressPoints(ist).Z3D,
                            Piles(ipile).MyPile.MyRes.StressPoints(ist), midleheight, DrawMyResults, MOD_3D_Project.DesignSections(ids).PileCapPileSummary)

                Next

            End If
            'set results for piles if analysis has been made


        End Sub
        ''' <summary>
        ''' Builds the same prism as updatePreanalysisSlab, but in global coordinates: the outline
        ''' is shifted by (xg, yg) and z by zg+z, and the wire vertices coincide with the faces. It
        ''' appends to graphicObjectsSlab without clearing, so the caller (updateSlabGraphics)
        ''' clears it first.
        ''' </summary>
        Public Sub update3D(ByRef wireoffset As Double, ByRef xoffset As Double, ByRef yoffset As Double)
            Dim G As New GraphicsObjectInt, pointsX(), pointsY() As Double
            GeneratePathPTS(pointsX, pointsY, True, False)
            G.renderingStyle = 1 'patch type representation

            ReDim G.vertices((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)
            ReDim G.Wirevertices((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)
            ReDim G.colors((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)
            ReDim G.Wirecolors((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)
            ReDim G.indices(pointsX.GetUpperBound(0) * 6 * 2 + 6 - 1) : ReDim G.Wireindices((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)

            Dim np As Integer = 0
            For i = 0 To pointsX.GetUpperBound(0)
                ' The top is at T+zg+z. For example, T=0.5, zg=0 and z=-1 put the top at -0.5 and
                ' the bottom (next loop) at -1.
                G.vertices(np) = pointsX(i) + Me.xg : G.vertices(np + 1) = pointsY(i) + Me.yg : G.vertices(np + 2) = Me.T + Me.zg + Me.z
                G.Wirevertices(np) = pointsX(i) + Me.xg : G.Wirevertices(np + 1) = pointsY(i) + Me.yg : G.Wirevertices(np + 2) = 1.0 * Me.T + Me.zg + Me.z
                np += 3
            Next
            For i = 0 To pointsX.GetUpperBound(0)
                G.vertices(np) = pointsX(i) + Me.xg : G.vertices(np + 1) = pointsY(i) + Me.yg : G.vertices(np + 2) = 0.0 + Me.zg + Me.z
                G.Wirevertices(np) = pointsX(i) + Me.xg : G.Wirevertices(np + 1) = pointsY(i) + Me.yg : G.Wirevertices(np + 2) = 0.0 + Me.zg + Me.z
                np += 3
            Next
            np = 0
            'set colors for slab ignore parameter colored by height
            For i = 0 To pointsX.GetUpperBound(0)
                Dim clr As Drawing.Color = Drawing.Color.LightGray
                G.colors(np) = clr.R / 255 : G.colors(np + 1) = clr.G / 255 : G.colors(np + 2) = clr.B / 255
                np += 3
            Next
            For i = 0 To pointsX.GetUpperBound(0)
                Dim clr As Drawing.Color = Drawing.Color.LightGray

                G.colors(np) = clr.R / 255 : G.colors(np + 1) = clr.G / 255 : G.colors(np + 2) = clr.B / 255
                np += 3
            Next


            'define triangles
            np = 0
            For i = 1 To pointsX.GetUpperBound(0) - 1
                G.indices(np) = 0 : G.indices(np + 1) = i : G.indices(np + 2) = i + 1
                G.indices(np + 3) = (pointsX.GetUpperBound(0) + 1) : G.indices(np + 4) = (pointsX.GetUpperBound(0) + 1) + i : G.indices(np + 5) = (pointsX.GetUpperBound(0) + 1) + i + 1
                'top
                np += 6
            Next
            For i = 0 To pointsX.GetUpperBound(0) - 1
                G.indices(np) = i : G.indices(np + 1) = i + 1 : G.indices(np + 2) = (pointsX.GetUpperBound(0) + 1) + i
                G.indices(np + 3) = (pointsX.GetUpperBound(0) + 1) + i : G.indices(np + 4) = (pointsX.GetUpperBound(0) + 1) + i + 1 : G.indices(np + 5) = i + 1
                np += 6
            Next
            G.indices(np) = 0 : G.indices(np + 1) = pointsX.GetUpperBound(0) - 1 + 1 : G.indices(np + 2) = (pointsX.GetUpperBound(0) + 1) + 0
            G.indices(np + 3) = (pointsX.GetUpperBound(0) + 1) + 0 : G.indices(np + 4) = (pointsX.GetUpperBound(0) + 1) + (pointsX.GetUpperBound(0) - 1 + 1) : G.indices(np + 5) = pointsX.GetUpperBound(0) - 1 + 1
            'both planes are now defined  


            np = 0
            For i = 0 To pointsX.GetUpperBound(0) - 1
                G.Wireindices(np) = i : G.Wireindices(np + 1) = i + 1
                G.Wireindices(np + 2) = (pointsX.GetUpperBound(0) + i + 1) : G.Wireindices(np + 3) = (pointsX.GetUpperBound(0) + i + 2)
                G.Wireindices(np + 4) = i : G.Wireindices(np + 5) = (pointsX.GetUpperBound(0) + i + 1)


                'top
                np += 6
            Next
            G.Wireindices(np) = pointsX.GetUpperBound(0)
            G.Wireindices(np + 1) = 0
            G.Wireindices(np + 2) = pointsX.GetUpperBound(0) + pointsX.GetUpperBound(0) + 1
            G.Wireindices(np + 3) = pointsX.GetUpperBound(0) + 1
            G.Wireindices(np + 4) = pointsX.GetUpperBound(0)
            G.Wireindices(np + 5) = pointsX.GetUpperBound(0) + pointsX.GetUpperBound(0) + 1

            np = 0
            'both planes are now defined  
            graphicObjectsSlab.Add(G)

        End Sub
        ''' <summary>
        ''' Builds the same local-coordinate prism and draws it immediately, wire first and then the
        ''' faces at opacity 1, instead of storing it, so none of the footing's lists change.
        ''' </summary>
        Public Sub draw3d(ByRef wireoffset As Double, ByRef xoffset As Double, ByRef yoffset As Double)
            Dim G As New GraphicsObjectInt, pointsX(), pointsY() As Double
            GeneratePathPTS(pointsX, pointsY, True, False)
            G.renderingStyle = 1 'patch type representation

            ReDim G.vertices((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)
            ReDim G.Wirevertices((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)
            ReDim G.colors((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)
            ReDim G.Wirecolors((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)
            ReDim G.indices(pointsX.GetUpperBound(0) * 6 * 2 + 6 - 1) : ReDim G.Wireindices((pointsX.GetUpperBound(0) + 1) * 3 * 2 - 1)

            Dim np As Integer = 0
            For i = 0 To pointsX.GetUpperBound(0)
                G.vertices(np) = pointsX(i) : G.vertices(np + 1) = pointsY(i) : G.vertices(np + 2) = Me.T
                ' Unlike updatePreanalysisSlab, the wire vertices here sit exactly on the top and
                ' bottom faces.
                G.Wirevertices(np) = pointsX(i) : G.Wirevertices(np + 1) = pointsY(i) : G.Wirevertices(np + 2) = 1.0 * Me.T
                np += 3
            Next
            For i = 0 To pointsX.GetUpperBound(0)
                G.vertices(np) = pointsX(i) : G.vertices(np + 1) = pointsY(i) : G.vertices(np + 2) = 0
                G.Wirevertices(np) = pointsX(i) : G.Wirevertices(np + 1) = pointsY(i) : G.Wirevertices(np + 2) = 0
                np += 3
            Next
            np = 0
            'set colors for slab ignore parameter colored by height
            For i = 0 To pointsX.GetUpperBound(0)
                Dim clr As Drawing.Color = Drawing.Color.LightGray
                G.colors(np) = clr.R / 255 : G.colors(np + 1) = clr.G / 255 : G.colors(np + 2) = clr.B / 255
                np += 3
            Next
            For i = 0 To pointsX.GetUpperBound(0)
                Dim clr As Drawing.Color = Drawing.Color.LightGray
                G.colors(np) = clr.R / 255 : G.colors(np + 1) = clr.G / 255 : G.colors(np + 2) = clr.B / 255
                np += 3
            Next


            'define triangles
            np = 0
            For i = 1 To pointsX.GetUpperBound(0) - 1
                G.indices(np) = 0 : G.indices(np + 1) = i : G.indices(np + 2) = i + 1
                G.indices(np + 3) = (pointsX.GetUpperBound(0) + 1) : G.indices(np + 4) = (pointsX.GetUpperBound(0) + 1) + i : G.indices(np + 5) = (pointsX.GetUpperBound(0) + 1) + i + 1
                'top
                np += 6
            Next
            For i = 0 To pointsX.GetUpperBound(0) - 1
                G.indices(np) = i : G.indices(np + 1) = i + 1 : G.indices(np + 2) = (pointsX.GetUpperBound(0) + 1) + i
                G.indices(np + 3) = (pointsX.GetUpperBound(0) + 1) + i : G.indices(np + 4) = (pointsX.GetUpperBound(0) + 1) + i + 1 : G.indices(np + 5) = i + 1
                np += 6
            Next
            G.indices(np) = 0 : G.indices(np + 1) = pointsX.GetUpperBound(0) - 1 + 1 : G.indices(np + 2) = (pointsX.GetUpperBound(0) + 1) + 0
            G.indices(np + 3) = (pointsX.GetUpperBound(0) + 1) + 0 : G.indices(np + 4) = (pointsX.GetUpperBound(0) + 1) + (pointsX.GetUpperBound(0) - 1 + 1) : G.indices(np + 5) = pointsX.GetUpperBound(0) - 1 + 1
            'both planes are now defined  


            np = 0
            For i = 0 To pointsX.GetUpperBound(0) - 1
                G.Wireindices(np) = i : G.Wireindices(np + 1) = i + 1
                G.Wireindices(np + 2) = (pointsX.GetUpperBound(0) + i + 1) : G.Wireindices(np + 3) = (pointsX.GetUpperBound(0) + i + 2)
                G.Wireindices(np + 4) = i : G.Wireindices(np + 5) = (pointsX.GetUpperBound(0) + i + 1)


                'top
                np += 6
            Next
            G.Wireindices(np) = pointsX.GetUpperBound(0)
            G.Wireindices(np + 1) = 0
            G.Wireindices(np + 2) = pointsX.GetUpperBound(0) + pointsX.GetUpperBound(0) + 1
            G.Wireindices(np + 3) = pointsX.GetUpperBound(0) + 1
            G.Wireindices(np + 4) = pointsX.GetUpperBound(0)
            G.Wireindices(np + 5) = pointsX.GetUpperBound(0) + pointsX.GetUpperBound(0) + 1

            np = 0
            'both planes are now defined  
            G.drawWire()
            G.drawGraphicsOpacity(1)

        End Sub

        ''' <summary>
        ''' Sizes every stage-indexed array to NSTR+1 entries, resets the restraint spring arrays,
        ''' names the footing and applies the default dimensions chosen by nU.
        ''' </summary>
        Public Sub SetDefault(ByVal Xpos As Double, ByVal Zpos As Double, ByRef nF As Integer, ByVal n1 As Integer, ByRef ST() As MOD_StageClass.Stage, ByVal nU As Integer, ByVal nST_MAX As Integer)
            Dim I As Integer

            Dim NST As Integer = ST.Count - 1
            ' Arrays are sized for whichever is larger, the stage list or nST_MAX. For example, 3
            ' stages (NST=2) and nST_MAX=5 give NSTR=5 and 6 entries.
            Dim NSTR As Integer = Math.Max(NST, nST_MAX)

            ' ReDim without Preserve discards earlier values and resets every entry to 0 or False,
            ' so any existing per-stage loads are lost.
            ReDim Me.IsActive(NSTR), Mx(NSTR), Myy(NSTR), Torsion(NSTR), P(NSTR), Vx(NSTR), Vy(NSTR), TreatAsPointLoad(NSTR), AverageLoad(NSTR)
            ' Each restraint spring's Rx, Ry and Rz arrays are resized to the same stage count and
            ' reset in the same way.
            For I = 0 To RestrainSlabSprings.Count - 1
                ReDim RestrainSlabSprings(I).Rx(NSTR), RestrainSlabSprings(I).Ry(NSTR), RestrainSlabSprings(I).Rz(NSTR)
            Next


            ' nF is used only in the default name; for example, nF=3 gives "New Footing 3".
            Me.Name = "New Footing " & nF
            Me.x = Xpos

            ' Only stages 0..NST are reset explicitly; entries past NST keep the defaults that
            ' ReDim gave them.
            For I = 0 To NST
                Me.Mx(I) = 0 : Me.Myy(I) = 0 : Me.P(I) = 0 : Me.Vx(I) = 0 : Me.Vy(I) = 0
                Me.IsActive(I) = False : Me.TreatAsPointLoad(I) = False : Me.AverageLoad(I) = False
            Next I
            ' The footing is active from stage n1 onward. With n1=1 and NSTR=5, stage 0 stays
            ' inactive and stages 1..5 are active. If n1 exceeds NSTR, no stage is active.
            For I = n1 To NSTR
                Me.IsActive(I) = True
            Next I
            ' nU=1 and nU>=2 select two default dimension sets. Any other value leaves T, L, Bx,
            ' By, Dx, Dy, Dyw and nMin unchanged.
            If nU = 1 Then
                Me.T = 2 : Me.L = 10 : Me.Bx = 5 : Me.By = 5 : Me.Dx = 1 : Me.Dy = 1 : Me.Dyw = 2
                Me.nMin = 5
            ElseIf nU >= 2 Then
                Me.T = 0.5 : Me.L = 3 : Me.Bx = 2 : Me.By = 2 : Me.Dx = 0.25 : Me.Dy = 0.25 : Me.Dyw = 0.5
                Me.nMin = 5
            End If
        End Sub

    End Class
End Module
