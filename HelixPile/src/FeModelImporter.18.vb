' Builds the 3D post-processing graphics of the tetrahedral soil mesh and of the structural
' members in it, for the stage index a. update3DFEMpost is the entry point. It sets
' DisplacementScale from getScale and gets zone flags and colours for each element. It then draws
' each active element in a zone or material colour, or, when a soil result is selected
' (SelectedNode is not -1), hands over to update3DfemPostProcess_soil, which builds one shared
' mesh coloured by nodal values. The getCurrentsoilResult functions map that same SelectedNode to
' a value list, a minimum, a maximum and a reverse flag, which are passed together to the plane
' and line section renderers so the sections use the soil plot's colour scale. Walls, slabs,
' beam-type members, foundations, piles and buildings are then updated in turn, and the beam types
' choose mesh or result drawing from the shared ActiveBeamStage.
Imports System.Drawing.Imaging
Imports System.Runtime.Serialization.Formatters.Binary
Imports OpenTK.Graphics.OpenGL
Imports OpenTK

Partial Class FeModelImporter

#Region "Objects for 3D FEMesh"

    'FEM mesh objects

    'Nodes

    'Objects

    'Graphics

    'section

    'Line section


#End Region


#Region "Update for 3D FEMesh Post Processing"

    ''' <summary>
    ''' Rebuilds the post-processing graphics for stage a. Every later step reads DisplacementScale,
    ''' so it is set before anything is drawn; the structural loops run after the soil, the sections
    ''' and the loads.
    ''' </summary>
    Public Sub update3DFEMpost(ByRef a As Integer)

        DisplacementScale = getScale()

        ' Both arrays use the same upper bound as the element loop below, TetraElements.Count
        ' minus GetInt(0), so every element index that loop visits has a slot.
        Dim soilZoneFlags(-BinaryResources.GetInt(0) + BinaryResources.GetInt(0) + TetraElements.Count - BinaryResources.GetInt(0)) As Boolean
        Dim soilZoneColors(-BinaryResources.GetInt(0) + BinaryResources.GetInt(0) + TetraElements.Count - BinaryResources.GetInt(0)) As Color

        ' Both arrays go to Update3DFEMmesh_soilzones before the render loop reads them. Any
        ' element whose flag it leaves set is drawn in its zone colour rather than its material
        ' colour.
        Update3DFEMmesh_soilzones(soilZoneFlags, soilZoneColors, a)

        Dim k As Integer

        ' Render soil
        If UnitConversions.SelectedNode = -1 Then
            ' With no result selected, both lists are rebuilt together and one entry is appended
            ' to each per drawn element, so position i in GraphicsObjects and position i in
            ' ActiveFlags describe the same element.
            GraphicsObjects.Clear()
            ActiveFlags.Clear()

            For k = BinaryResources.GetInt(1) To TetraElements.Count - BinaryResources.GetInt(0)
                ' Elements inactive in stage a are skipped, so list positions count only the
                ' active elements and differ from element indices once one is skipped.
                If TetraElements(k).Active(a) Then
                    If soilZoneFlags(k) Then
                        GraphicsObjects.Add(TetraElements(k).renderObject(soilZoneColors(k), ResultsReady, DisplacementScale))
                        ' ActiveFlags gets a different constant in each branch, recording whether
                        ' the zone colour or the material colour was used for this entry.
                        ActiveFlags.Add(BinaryResources.GetInt(0))
                    Else
                        ' The material colour comes from Project.Sleeves, indexed by the element's
                        ' MaterialId plus an offset.
                        GraphicsObjects.Add(TetraElements(k).renderObject(Project.Sleeves(TetraElements(k).MaterialId + BinaryResources.GetInt(0)).Color, ResultsReady, DisplacementScale))
                        ActiveFlags.Add(BinaryResources.GetInt(1))
                    End If
                End If
            Next
        Else
            ' With a result selected, GraphicsObjects and ActiveFlags are left as they were, and
            ' the combined result-coloured mesh is built in GraphicsObjects2 instead.
            update3DfemPostProcess_soil(a)
        End If

        ' Without a selected result, the cut plane gets geometry only. Otherwise it gets the
        ' current list, minimum, maximum and reverse flag (minimum before maximum) so its colours
        ' match the soil mesh.
        If ShowPlaneSection And IsNothing(PlaneSection) = False Then
            If UnitConversions.SelectedNode = -1 Then
                PlaneSection.updateGraphics(TetraElements, a)
            Else
                PlaneSection.updateGraphics(TetraElements, a, getCurrentsoilResultList, getCurrentsoilResultVmin, getCurrentsoilResultVmax, getCurrentSoilresultReverse)
            End If

        End If

        ' The line section is only redrawn while a soil result is selected; with SelectedNode at
        ' -1 its graphics are left unchanged.
        If ShowLineSection And IsNothing(LineGraphics) = False Then
            If UnitConversions.SelectedNode <> -1 Then
                LineGraphics.updateGraphics(TetraElements, a, getCurrentsoilResultList, getCurrentsoilResultVmin, getCurrentsoilResultVmax, getCurrentSoilresultReverse)
            End If
        End If

        ' Render surface
        If WaterSurfaces.Count - BinaryResources.GetInt(0) >= a Then WaterSurfaces(a).updateGraphics(Color.Aqua, BinaryResources.GetFloat(20))

        ' Render ful plane loads
        For k = BinaryResources.GetInt(1) To PlaneLoads.Count - BinaryResources.GetInt(0)
            ' Both load kinds take OffsetY before OffsetX along with the stage. Plane loads are
            ' drawn in red and area loads in sky blue.
            PlaneLoads(k).updateGraphics(OffsetY, OffsetX, a, Color.Red)
        Next

        For k = BinaryResources.GetInt(1) To AreaLoads.Count - BinaryResources.GetInt(0)
            AreaLoads(k).updateGraphics(OffsetY, OffsetX, a, Color.SkyBlue)
        Next

        For k = BinaryResources.GetInt(1) To ExtrudedVolumes.Count - BinaryResources.GetInt(0)
        Next

        For k = BinaryResources.GetInt(1) To walls.Count - BinaryResources.GetInt(0)
            ' Walls, and both slab lists below, draw from ShellResults for stage a and the active
            ' layer, and get the importer itself as the last argument.
            walls(k).updateGraphics_Post(a, Project.ModelProperties.extrudeView, UnitConversions.ActiveLayer, ShellResults, ResultsReady, DisplacementScale, Me)
        Next

        For k = BinaryResources.GetInt(1) To SecondaryBeams.Count - BinaryResources.GetInt(0)
            ' Beam-type members follow ActiveBeamStage, a shared field separate from a. At -1 they
            ' draw their undeformed mesh; otherwise they draw BeamResults for that stage.
            If FeModelImporter.ActiveBeamStage = -1 Then
                SecondaryBeams(k).updateGraphics_Mesh()
            Else
                SecondaryBeams(k).updateGraphics_Post(BeamResults, FeModelImporter.ActiveBeamStage, ResultsReady, DisplacementScale)
            End If
        Next

        For k = BinaryResources.GetInt(1) To StrutBeams.Count - BinaryResources.GetInt(0)
            If FeModelImporter.ActiveBeamStage = -1 Then
                StrutBeams(k).updateGraphics_Mesh()
            Else
                StrutBeams(k).updateGraphics_Post(BeamResults, FeModelImporter.ActiveBeamStage, ResultsReady, DisplacementScale)
            End If
        Next

        For k = BinaryResources.GetInt(1) To Slabs2.Count - BinaryResources.GetInt(0)
            Slabs2(k).updateGraphics_Post(a, Project.ModelProperties.extrudeView, UnitConversions.ActiveLayer, ShellResults, ResultsReady, DisplacementScale, Me)
        Next

        For k = BinaryResources.GetInt(1) To Anchors.Count - BinaryResources.GetInt(0)
            If FeModelImporter.ActiveBeamStage = -1 Then
                Anchors(k).updateGraphics_Mesh()
            Else
                ' Unlike the other beam types, anchors get neither ResultsReady nor
                ' DisplacementScale here.
                Anchors(k).updateGraphics_Post(BeamResults, FeModelImporter.ActiveBeamStage)
            End If
        Next

        For k = BinaryResources.GetInt(1) To Tiebacks.Count - BinaryResources.GetInt(0)
            If FeModelImporter.ActiveBeamStage = -1 Then
                Tiebacks(k).updateGraphics_Mesh()
            Else
                Tiebacks(k).updateGraphics_Post(BeamResults, FeModelImporter.ActiveBeamStage, ResultsReady, DisplacementScale)
            End If
        Next

        For k = BinaryResources.GetInt(1) To GenericBeams.Count - BinaryResources.GetInt(0)
            If FeModelImporter.ActiveBeamStage = -1 Then
                GenericBeams(k).updateGraphics_Mesh()
            Else
                GenericBeams(k).updateGraphics_Post(BeamResults, FeModelImporter.ActiveBeamStage, ResultsReady, DisplacementScale)
            End If
        Next

        For k = BinaryResources.GetInt(1) To Foundations.Count - BinaryResources.GetInt(0)
            ' Foundations, and buildings further down, get only the stage and the importer.
            Foundations(k).updateGraphics_Post(a, Me)
        Next

        For k = BinaryResources.GetInt(1) To Piles.Count - BinaryResources.GetInt(0)
            If FeModelImporter.ActiveBeamStage = -1 Then
                Piles(k).updateGraphics_Mesh()
            Else
                Piles(k).updateGraphics_Post(BeamResults, FeModelImporter.ActiveBeamStage, ResultsReady, DisplacementScale)
            End If
        Next

        For k = BinaryResources.GetInt(1) To Slabs3.Count - BinaryResources.GetInt(0)
            Slabs3(k).updateGraphics_Post(a, Project.ModelProperties.extrudeView, UnitConversions.ActiveLayer, ShellResults, ResultsReady, DisplacementScale, Me)
        Next

        For k = BinaryResources.GetInt(1) To SecondaryTiebacks.Count - BinaryResources.GetInt(0)
            If FeModelImporter.ActiveBeamStage = -1 Then
                SecondaryTiebacks(k).updateGraphics_Mesh()
            Else
                SecondaryTiebacks(k).updateGraphics_Post(BeamResults, FeModelImporter.ActiveBeamStage, ResultsReady, DisplacementScale)
            End If
        Next

        For k = BinaryResources.GetInt(1) To Buildings.Count - BinaryResources.GetInt(0)
            Buildings(k).updateGraphics_Post(a, Me)
        Next

    End Sub

    ''' <summary>
    ''' Repeats only the cut-plane step of update3DFEMpost, with the same branching on SelectedNode,
    ''' so the plane can be redrawn without rebuilding the soil mesh or the members.
    ''' </summary>
    Public Sub update3DFEMpost_onlyCutSection(ByRef a As Integer)
        If ShowPlaneSection And IsNothing(PlaneSection) = False Then
            If UnitConversions.SelectedNode = -1 Then
                PlaneSection.updateGraphics(TetraElements, a)
            Else
                PlaneSection.updateGraphics(TetraElements, a, getCurrentsoilResultList, getCurrentsoilResultVmin, getCurrentsoilResultVmax, getCurrentSoilresultReverse)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repeats only the line-section step of update3DFEMpost. It does nothing unless a soil result
    ''' is selected and LineGraphics exists.
    ''' </summary>
    Public Sub update3DFEMpost_onlyLineSection(ByRef a As Integer)
        If ShowLineSection And IsNothing(LineGraphics) = False Then
            If UnitConversions.SelectedNode <> -1 Then
                LineGraphics.updateGraphics(TetraElements, a, getCurrentsoilResultList, getCurrentsoilResultVmin, getCurrentsoilResultVmax, getCurrentSoilresultReverse)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Maps an index a to another index from a fixed table of BinaryResources constants, with keys
    ''' at offsets 0 to 6 and 8 to 10 from GetInt(0). For example, a = GetInt(0) + 3 returns
    ''' GetInt(17). Offset 7 and any other value return -1.
    ''' </summary>
    Public Function DeepfndTodEEPEXslabresults(ByRef a As Integer) As Integer
        Dim result As Integer

        Select Case a
            Case Is = BinaryResources.GetInt(0)
                result = BinaryResources.GetInt(19)
            Case Is = BinaryResources.GetInt(0) + 1
                result = BinaryResources.GetInt(20)
            Case Is = BinaryResources.GetInt(0) + 2
                result = BinaryResources.GetInt(21)
            Case Is = BinaryResources.GetInt(0) + 3
                result = BinaryResources.GetInt(17)
            Case Is = BinaryResources.GetInt(0) + 4
                result = BinaryResources.GetInt(18)
            Case Is = BinaryResources.GetInt(0) + 5
                result = BinaryResources.GetInt(2)
            Case Is = BinaryResources.GetInt(0) + 6
                result = BinaryResources.GetInt(15)
            Case Is = BinaryResources.GetInt(0) + 8
                result = BinaryResources.GetInt(22)
            Case Is = BinaryResources.GetInt(0) + 9
                result = BinaryResources.GetInt(23)
            Case Is = BinaryResources.GetInt(0) + 10
                result = BinaryResources.GetInt(24)
            Case Else
                result = -1
        End Select

        Return result
    End Function


    'Get results depending from selected result from combobox
    Public Function getCurrentsoilResultList() As List(Of Double)
        ' Stays Nothing when SelectedNode is outside 0 to 17, the same cases that
        ' update3DfemPostProcess_soil handles.
        Dim result As List(Of Double)

        ' Cases 0 to 14, 16 and 17 return the list held by the matching SoilResults member. Case
        ' 15 builds a new list instead.
        Select Case UnitConversions.SelectedNode
            Case Is = 0
                result = SoilResults.sxx
            Case Is = 1
                result = SoilResults.syy
            Case Is = 2
                result = SoilResults.szz
            Case Is = 3
                result = SoilResults.txy
            Case Is = 4
                result = SoilResults.txz
            Case Is = 5
                result = SoilResults.tyz
            Case Is = 6
                result = SoilResults.Dx
            Case Is = 7
                result = SoilResults.Dy
            Case Is = 8
                result = SoilResults.Dz
            Case Is = 9
                result = SoilResults.Psteadystate
            Case Is = 10
                result = SoilResults.Pexcess
            Case Is = 11
                result = SoilResults.qabs
            Case Is = 12
                result = SoilResults.qx
            Case Is = 13
                result = SoilResults.qy
            Case Is = 14
                result = SoilResults.Head
            Case Is = 15
                ' Computes the displacement magnitude at each node from Dx, Dy and Dz, each raised
                ' to the power GetDouble(11) before the square root. The length follows Dx, so Dy
                ' and Dz need at least as many entries.
                result = New List(Of Double)
                For i As Integer = 0 To SoilResults.Dx.Count - 1
                    result.Add(Math.Sqrt((SoilResults.Dx(i) ^ BinaryResources.GetDouble(11)) + (SoilResults.Dy(i) ^ BinaryResources.GetDouble(11)) + (SoilResults.Dz(i) ^ BinaryResources.GetDouble(11))))
                Next
            Case Is = 16
                result = SoilResults.failureRatio
            Case Is = 17
                result = SoilResults.lodeAngle

        End Select

        Return result
    End Function

    Public Function getCurrentsoilResultVmax() As Double
        Dim result As Double

        ' Uses the same index mapping as getCurrentsoilResultList. A SelectedNode outside 0 to 17
        ' matches no case and returns the Double default of 0, so -1 gives 0.
        Select Case UnitConversions.SelectedNode
            Case Is = 0
                result = SoilResults.sxxmax
            Case Is = 1
                result = SoilResults.syymax
            Case Is = 2
                result = SoilResults.szzmax
            Case Is = 3
                result = SoilResults.txymax
            Case Is = 4
                result = SoilResults.txzmax
            Case Is = 5
                result = SoilResults.tyzmax
            Case Is = 6
                result = SoilResults.Dxmax
            Case Is = 7
                result = SoilResults.Dymax
            Case Is = 8
                result = SoilResults.Dzmax
            Case Is = 9
                result = SoilResults.PsteadyMax
            Case Is = 10
                result = SoilResults.PexcessMax
            Case Is = 11
                result = SoilResults.qabsMax
            Case Is = 12
                result = SoilResults.qxMax
            Case Is = 13
                result = SoilResults.qyMax
            Case Is = 14
                result = SoilResults.HeadMax
            Case Is = 15
                ' The magnitude case reads the stored UnormMax rather than scanning the list built
                ' in getCurrentsoilResultList.
                result = SoilResults.UnormMax
            Case Is = 16
                result = SoilResults.FailureRatioMax
            Case Is = 17
                result = SoilResults.lodeAngleMax

        End Select

        Return result
    End Function

    Public Function getCurrentsoilResultVmin() As Double
        Dim result As Double

        ' Mirrors getCurrentsoilResultVmax case by case; an unmatched SelectedNode likewise
        ' returns 0.
        Select Case UnitConversions.SelectedNode
            Case Is = 0
                result = SoilResults.sxxmin
            Case Is = 1
                result = SoilResults.syymin
            Case Is = 2
                result = SoilResults.szzmin
            Case Is = 3
                result = SoilResults.txymin
            Case Is = 4
                result = SoilResults.txzmin
            Case Is = 5
                result = SoilResults.tyzmin
            Case Is = 6
                result = SoilResults.Dxmin
            Case Is = 7
                result = SoilResults.Dymin
            Case Is = 8
                result = SoilResults.Dzmin
            Case Is = 9
                result = SoilResults.PsteadyMin
            Case Is = 10
                result = SoilResults.PexcessMin
            Case Is = 11
                result = SoilResults.qabsMin
            Case Is = 12
                result = SoilResults.qxMin
            Case Is = 13
                result = SoilResults.qyMin
            Case Is = 14
                result = SoilResults.HeadMin
            Case Is = 15
                result = SoilResults.UnormMin
            Case Is = 16
                result = SoilResults.FailureRatioMin
            Case Is = 17
                result = SoilResults.lodeAngleMin

        End Select

        Return result
    End Function

    ''' <summary>
    ''' The Integer constants assigned here become Boolean on assignment, with zero giving False and
    ''' nonzero giving True.
    ''' </summary>
    Public Function getCurrentSoilresultReverse() As Boolean
        Dim result As Boolean

        Select Case UnitConversions.SelectedNode
            ' Case Is = 0, 1, 2 matches any of the three values.
            Case Is = 0, 1, 2
                result = BinaryResources.GetInt(0)
            ' This case starts from the same constant as 0 to 2 and switches only when the largest
            ' upward Dz outweighs the largest downward one. For example, Dzmax 0.002 and Dzmin
            ' -0.010 keep the first value, since 0.002 is not greater than 0.010.
            Case Is = BinaryResources.GetInt(19)
                result = BinaryResources.GetInt(0)

                If Math.Abs(SoilResults.Dzmax) > Math.Abs(SoilResults.Dzmin) Then
                    result = BinaryResources.GetInt(1)
                End If
            Case Else
                result = BinaryResources.GetInt(1)
        End Select


        Return result
    End Function


    ''' <summary>
    ''' Builds one GraphicsObjectInt for the whole mesh. It holds deformed node positions, a colour
    ''' and colour-bar texture coordinate per node, and face and edge index lists for each tetra
    ''' active in stage a. It replaces whatever GraphicsObjects2 held before.
    ''' </summary>
    Public Sub update3DfemPostProcess_soil(ByRef a As Integer)

        GraphicsObjects2.Clear()

        Dim graphics As New GraphicsObjectInt
        graphics.PlotGraphicsType = BinaryResources.GetInt(0)
        graphics.renderingStyle = BinaryResources.GetInt(0)

        ' Maps a node id to its position in Nodes2, so element node references, which are ids, can
        ' become vertex numbers. The array is sized from the last node's id, so every id must be
        ' no larger than that. If id 7 sits at position k, then nodeIndex(7) = k.
        Dim nodeIndex(0 To Nodes2(Nodes2.Count - BinaryResources.GetInt(0)).id) As Integer

        ' The vertex, wire-vertex and colour arrays use the per-node stride that pos advances by.
        ' texcoords uses its own stride, the one texPos advances by.
        ReDim graphics.vertices(0 To BinaryResources.GetInt(2) * Nodes2.Count - BinaryResources.GetInt(0))
        ReDim graphics.Wirevertices(0 To BinaryResources.GetInt(2) * Nodes2.Count - BinaryResources.GetInt(0))
        ReDim graphics.colors(0 To BinaryResources.GetInt(2) * Nodes2.Count - BinaryResources.GetInt(0))
        ReDim graphics.texcoords(0 To BinaryResources.GetInt(3) * Nodes2.Count - BinaryResources.GetInt(0))

        Dim pos, k, texPos As Integer

        ' The factor multiplying DisplacementScale changes when ResultsReady is set, so
        ' ResultsReady decides how much deformation the vertices show.
        Dim displacementFactor As Double = BinaryResources.GetDouble(8)

        If ResultsReady Then displacementFactor = BinaryResources.GetDouble(9)

        'Store node coordinates
        pos = BinaryResources.GetInt(1)

        For k = BinaryResources.GetInt(1) To Nodes2.Count - BinaryResources.GetInt(0)
            ' Each coordinate is the original position plus factor times scale times displacement.
            ' With x = 10, ux = 0.01 and factor times scale = 50, the vertex sits at 10.5.
            graphics.vertices(pos) = Nodes2(k).x + displacementFactor * DisplacementScale * Nodes2(k).ux
            graphics.vertices(pos + BinaryResources.GetInt(0)) = Nodes2(k).y + displacementFactor * DisplacementScale * Nodes2(k).uy
            graphics.vertices(pos + BinaryResources.GetInt(3)) = Nodes2(k).z + displacementFactor * DisplacementScale * Nodes2(k).uz
            ' Wire vertices get the same deformed positions, so the wireframe lies exactly on the
            ' shaded faces.
            graphics.Wirevertices(pos) = Nodes2(k).x + displacementFactor * DisplacementScale * Nodes2(k).ux
            graphics.Wirevertices(pos + BinaryResources.GetInt(0)) = Nodes2(k).y + displacementFactor * DisplacementScale * Nodes2(k).uy
            graphics.Wirevertices(pos + BinaryResources.GetInt(3)) = Nodes2(k).z + displacementFactor * DisplacementScale * Nodes2(k).uz
            pos = pos + BinaryResources.GetInt(2)
            ' nodeIndex must be complete before the index loops below run, because they translate
            ' element node ids through it.
            nodeIndex(Nodes2(k).id) = k
        Next

        pos = BinaryResources.GetInt(1)
        texPos = BinaryResources.GetInt(1)

        Dim vMax, vMin As Double

        ' vMax and vMin are filled ByRef only when SelectedNode is at least GetInt(1). Otherwise
        ' both stay 0.
        If UnitConversions.SelectedNode >= BinaryResources.GetInt(1) Then getSoilResultsMinMax(vMax, vMin, UnitConversions.SelectedNode)

        Dim nodeIdx, elemIdx As Integer

        ' Result lists are read by nodeIdx, the position in Nodes2, so each SoilResults list must
        ' follow the node order of Nodes2.
        For nodeIdx = BinaryResources.GetInt(1) To Nodes2.Count - BinaryResources.GetInt(0)
            Dim nodeColor As Color, barPosition As Double, reverse As Boolean

            Select Case UnitConversions.SelectedNode
                Case 0
                    ' Every case ends with the vertex colour set to white. The result is shown
                    ' through barPosition, which becomes the texture coordinate into the colour
                    ' bar.
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.sxx(nodeIdx), vMin, vMax, BinaryResources.GetInt(0))
                Case 1
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.syy(nodeIdx), vMin, vMax, BinaryResources.GetInt(0))
                Case 2
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.szz(nodeIdx), vMin, vMax, BinaryResources.GetInt(0))
                Case 3
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.txy(nodeIdx), vMin, vMax, BinaryResources.GetInt(1))
                Case 4
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.txz(nodeIdx), vMin, vMax, BinaryResources.GetInt(1))
                Case 5
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.tyz(nodeIdx), vMin, vMax, BinaryResources.GetInt(1))
                Case 6
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.Dx(nodeIdx), vMin, vMax, BinaryResources.GetInt(1))
                Case 7
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.Dy(nodeIdx), vMin, vMax, BinaryResources.GetInt(1))
                Case 8
                    ' Uses the same comparison of magnitudes as the Dz case of
                    ' getCurrentSoilresultReverse, so the direction with the larger extreme sets
                    ' the colour-bar orientation.
                    reverse = BinaryResources.GetInt(0)

                    If Math.Abs(vMax) > Math.Abs(vMin) Then reverse = BinaryResources.GetInt(1)

                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.Dz(nodeIdx), vMin, vMax, reverse)
                Case 9
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.Psteadystate(nodeIdx), vMin, vMax, BinaryResources.GetInt(1))
                Case 10
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.Pexcess(nodeIdx), vMin, vMax, BinaryResources.GetInt(1))

                Case 11
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.qabs(nodeIdx), vMin, vMax, BinaryResources.GetInt(1))
                Case 12
                    nodeColor = ColorMath.getColor(SoilResults.qx(nodeIdx), SoilResults.qxMin, SoilResults.qxMax, BinaryResources.GetInt(1))


                    nodeColor = Color.White
                    ' Only this case scales by the stored qxMin and qxMax rather than the vMin and
                    ' vMax fetched above.
                    barPosition = ColorMath.getColorBarPosition(SoilResults.qx(nodeIdx), SoilResults.qxMin, SoilResults.qxMax, BinaryResources.GetInt(1))

                Case 13
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.qy(nodeIdx), vMin, vMax, BinaryResources.GetInt(1))

                Case 14
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.Head(nodeIdx), vMin, vMax, BinaryResources.GetInt(1))

                Case 15
                    nodeColor = Color.White
                    ' Recomputes the displacement magnitude per node with the same formula as
                    ' getCurrentsoilResultList, rather than reading a stored list.
                    barPosition = ColorMath.getColorBarPosition(Math.Sqrt((SoilResults.Dx(nodeIdx) ^ BinaryResources.GetDouble(11)) + (SoilResults.Dy(nodeIdx) ^ BinaryResources.GetDouble(11)) + (SoilResults.Dz(nodeIdx) ^ BinaryResources.GetDouble(11))), vMin, vMax, BinaryResources.GetInt(1))

                Case 16
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.failureRatio(nodeIdx), vMin, vMax, BinaryResources.GetInt(1))

                Case 17
                    nodeColor = Color.White
                    barPosition = ColorMath.getColorBarPosition(SoilResults.lodeAngle(nodeIdx), vMin, vMax, BinaryResources.GetInt(1))

            End Select

            ' Converts the byte colour channels to floating-point values by dividing by one
            ' constant.
            graphics.colors(pos) = nodeColor.R / BinaryResources.GetDouble(669)
            graphics.colors(pos + BinaryResources.GetInt(0)) = nodeColor.G / BinaryResources.GetDouble(669)
            graphics.colors(pos + BinaryResources.GetInt(3)) = nodeColor.B / BinaryResources.GetDouble(669)
            ' Clamps the bar position between two constants, so values beyond vMin or vMax take
            ' the end colours. The second texture component is fixed.
            graphics.texcoords(texPos) = Math.Min(Math.Max(barPosition, BinaryResources.GetDouble(241)), BinaryResources.GetDouble(478))
            graphics.texcoords(texPos + BinaryResources.GetInt(0)) = BinaryResources.GetFloat(0)
            pos = pos + BinaryResources.GetInt(2)
            texPos = texPos + BinaryResources.GetInt(3)
        Next

        Dim activeCount As Integer

        activeCount = BinaryResources.GetInt(1)

        ' Active elements are counted first so the index arrays can be sized exactly before they
        ' are filled.
        For elemIdx = BinaryResources.GetInt(1) To TetraElements.Count - BinaryResources.GetInt(0)
            If TetraElements(elemIdx).Active(a) Then activeCount = activeCount + BinaryResources.GetInt(0)
        Next

        ' Sized as the per-element stride times the active count, the same stride pos advances by
        ' per element.
        ReDim graphics.indices(0 To BinaryResources.GetInt(23) * activeCount - BinaryResources.GetInt(0))

        pos = BinaryResources.GetInt(1)

        For elemIdx = BinaryResources.GetInt(1) To TetraElements.Count - BinaryResources.GetInt(0)
            If TetraElements(elemIdx).Active(a) Then
                ' In written order, the twelve entries name the node triples {1,2,3}, {1,4,2},
                ' {1,4,3} and {4,2,3}, the four faces of the tetrahedron.
                graphics.indices(pos) = nodeIndex(TetraElements(elemIdx).Node1.id)
                graphics.indices(pos + BinaryResources.GetInt(0)) = nodeIndex(TetraElements(elemIdx).Node2.id)
                graphics.indices(pos + BinaryResources.GetInt(3)) = nodeIndex(TetraElements(elemIdx).Node3.id)
                graphics.indices(pos + BinaryResources.GetInt(2)) = nodeIndex(TetraElements(elemIdx).Node1.id)
                graphics.indices(pos + BinaryResources.GetInt(15)) = nodeIndex(TetraElements(elemIdx).Node4.id)
                graphics.indices(pos + BinaryResources.GetInt(16)) = nodeIndex(TetraElements(elemIdx).Node2.id)
                graphics.indices(pos + BinaryResources.GetInt(17)) = nodeIndex(TetraElements(elemIdx).Node1.id)
                graphics.indices(pos + BinaryResources.GetInt(18)) = nodeIndex(TetraElements(elemIdx).Node4.id)
                graphics.indices(pos + BinaryResources.GetInt(19)) = nodeIndex(TetraElements(elemIdx).Node3.id)
                graphics.indices(pos + BinaryResources.GetInt(20)) = nodeIndex(TetraElements(elemIdx).Node4.id)
                graphics.indices(pos + BinaryResources.GetInt(21)) = nodeIndex(TetraElements(elemIdx).Node2.id)
                graphics.indices(pos + BinaryResources.GetInt(22)) = nodeIndex(TetraElements(elemIdx).Node3.id)
                pos = pos + BinaryResources.GetInt(23)
            End If
        Next

        ReDim graphics.Wirecolors(0 To BinaryResources.GetInt(2) * Nodes2.Count - BinaryResources.GetInt(0))
        ReDim graphics.Wireindices(0 To BinaryResources.GetInt(23) * activeCount - BinaryResources.GetInt(0))

        pos = BinaryResources.GetInt(1)

        For elemIdx = BinaryResources.GetInt(1) To TetraElements.Count - BinaryResources.GetInt(0)
            If TetraElements(elemIdx).Active(a) Then
                ' In written order, these entries form the node pairs 1-2, 1-3, 1-4, 2-3, 2-4 and
                ' 3-4, the six edges of the tetrahedron.
                graphics.Wireindices(pos) = nodeIndex(TetraElements(elemIdx).Node1.id)
                graphics.Wireindices(pos + BinaryResources.GetInt(0)) = nodeIndex(TetraElements(elemIdx).Node2.id)
                graphics.Wireindices(pos + BinaryResources.GetInt(3)) = nodeIndex(TetraElements(elemIdx).Node1.id)
                graphics.Wireindices(pos + BinaryResources.GetInt(2)) = nodeIndex(TetraElements(elemIdx).Node3.id)
                graphics.Wireindices(pos + BinaryResources.GetInt(15)) = nodeIndex(TetraElements(elemIdx).Node1.id)
                graphics.Wireindices(pos + BinaryResources.GetInt(16)) = nodeIndex(TetraElements(elemIdx).Node4.id)
                graphics.Wireindices(pos + BinaryResources.GetInt(17)) = nodeIndex(TetraElements(elemIdx).Node2.id)
                graphics.Wireindices(pos + BinaryResources.GetInt(18)) = nodeIndex(TetraElements(elemIdx).Node3.id)
                graphics.Wireindices(pos + BinaryResources.GetInt(19)) = nodeIndex(TetraElements(elemIdx).Node2.id)
                graphics.Wireindices(pos + BinaryResources.GetInt(20)) = nodeIndex(TetraElements(elemIdx).Node4.id)
                graphics.Wireindices(pos + BinaryResources.GetInt(21)) = nodeIndex(TetraElements(elemIdx).Node3.id)
                graphics.Wireindices(pos + BinaryResources.GetInt(22)) = nodeIndex(TetraElements(elemIdx).Node4.id)
                pos = pos + BinaryResources.GetInt(23)
            End If
        Next

        ' GraphicsObjects2 was cleared on entry, so after this call it holds this one mesh.
        GraphicsObjects2.Add(graphics)
    End Sub

    ''' <summary>
    ''' Scales displacements so the largest one drawn is a fixed fraction of the model size:
    ''' GetDouble(69) times modelSize divided by the largest displacement magnitude in the soil and
    ''' shell results. With modelSize 100 and a largest displacement of 0.05, the result is
    ''' GetDouble(69) times 2000. The result is returned as Object, holding either an Integer or a
    ''' Double.
    ''' </summary>
    Public Function getScale() As Object
        Dim modelSize As Double
        Dim result As Object
        modelSize = Math.Max(Math.Abs(ZLevel - ZLevel), Math.Max(Math.Abs(XMin - XMax), Math.Abs(Width - Width)))

        ' Both the minimum and the maximum of each component are checked because displacements can
        ' be negative. The running maximum starts from the baseline GetDouble(8).
        Dim maxDisplacement As Double = BinaryResources.GetDouble(8)

        maxDisplacement = Math.Max(maxDisplacement, Math.Max(Math.Abs(SoilResults.Dxmin), Math.Abs(SoilResults.Dxmax)))
        maxDisplacement = Math.Max(maxDisplacement, Math.Max(Math.Abs(SoilResults.Dymin), Math.Abs(SoilResults.Dymax)))
        maxDisplacement = Math.Max(maxDisplacement, Math.Max(Math.Abs(SoilResults.Dzmin), Math.Abs(SoilResults.Dzmax)))
        maxDisplacement = Math.Max(maxDisplacement, Math.Max(Math.Abs(ShellResults.Dxmin), Math.Abs(ShellResults.Dxmax)))
        maxDisplacement = Math.Max(maxDisplacement, Math.Max(Math.Abs(ShellResults.Dymin), Math.Abs(ShellResults.Dymax)))
        maxDisplacement = Math.Max(maxDisplacement, Math.Max(Math.Abs(ShellResults.Dzmin), Math.Abs(ShellResults.Dzmax)))

        ' If no magnitude rose above the baseline, the division is skipped and the constant
        ' GetInt(1) is returned instead.
        If maxDisplacement = BinaryResources.GetDouble(8) Then
            result = BinaryResources.GetInt(1)
        Else
            result = BinaryResources.GetDouble(69) * modelSize / maxDisplacement
        End If

        Return result
    End Function

#End Region

End Class
