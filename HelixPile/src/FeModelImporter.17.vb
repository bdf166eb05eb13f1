' Rebuilds and draws the staged 3D finite element view: soil tetrahedra, loads, water table and
' structural members, each filtered by a construction stage index. update3DFEMmesh must run for a
' stage first; it refills GraphicsObjects and ActiveFlags, and the render methods only draw what
' is already in those lists. Both update and render ask Update3DFEMmesh_soilzones which soil
' elements take a new material at that stage and what colour it has. render3DFEMmesh draws the
' mesh. render3DFEMpost draws results, choosing mesh or post drawing per member from
' ActiveBeamStage, UnitConversions.SelectedNode and the hide flags in the model properties.
Imports System.Math
Imports TriangleNet.Geometry

Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Rebuilds the cached soil graphics for stage i and refreshes the graphics of loads and
    ''' members; nothing is drawn here. i is passed ByRef but never assigned.
    ''' </summary>
    Public Sub update3DFEMmesh(ByRef i As Integer)

        ' Both arrays are indexed by zero-based element position and sized to TetraElements, so
        ' every ElementId from a soil zone must lie between 1 and TetraElements.Count.
        Dim soilElementChanged(TetraElements.Count - 1) As Boolean
        Dim soilElementNewColor(TetraElements.Count - 1) As System.Drawing.Color
        ' Fills the two arrays: for each element in a zone whose material changes at stage i, the
        ' flag is set and the new colour is stored. All other entries stay False and the default
        ' colour.
        Update3DFEMmesh_soilzones(soilElementChanged, soilElementNewColor, i)

        ' Both lists are cleared and refilled together, so ActiveFlags(k) always describes
        ' GraphicsObjects(k). Inactive elements are skipped, so k is not the TetraElements index.
        ' For example, with three elements where only 0 and 2 are active, entry 1 in the lists
        ' belongs to element 2.
        GraphicsObjects.Clear()
        ActiveFlags.Clear()
        For t = 0 To TetraElements.Count - 1
            If TetraElements(t).Active(i) Then
                ' A stage material change overrides the element's own material colour, and the
                ' True flag records that the override was applied.
                If soilElementChanged(t) Then
                    GraphicsObjects.Add(TetraElements(t).renderObject(soilElementNewColor(t), False, BinaryResources.GetDouble(8)))
                    ActiveFlags.Add(True)
                Else
                    ' Without an override, the colour comes from Project.Sleeves at the element's
                    ' MaterialId plus one.
                    GraphicsObjects.Add(TetraElements(t).renderObject(Project.Sleeves(TetraElements(t).MaterialId + 1).Color, False, BinaryResources.GetDouble(8)))
                    ActiveFlags.Add(False)
                End If
            End If
        Next
        ' A water surface is refreshed only when the list has an entry at the stage index. For
        ' example, with two surfaces, stages 0 and 1 are updated and stage 2 is skipped.
        If WaterSurfaces.Count - 1 >= i Then
            WaterSurfaces(i).updateGraphics(Color.Aqua, BinaryResources.GetFloat(20))
        End If
        ' Loads receive the stage and the model offsets and are updated whether or not they are
        ' active. Plane, linear and point loads are tinted red; area loads are tinted sky blue.
        For t = 0 To PlaneLoads.Count - 1

            PlaneLoads(t).updateGraphics(OffsetY, OffsetX, i, Color.Red)
        Next
        For s = 0 To LinearLoads.Count - 1
            LinearLoads(s).updateGraphics(OffsetY, OffsetX, i, Color.Red)
        Next
        For q = 0 To PointLoads.Count - 1
            PointLoads(q).updateGraphics(OffsetY, OffsetX, i, Color.Red)
        Next
        For t = 0 To AreaLoads.Count - 1
            AreaLoads(t).updateGraphics(OffsetY, OffsetX, i, Color.SkyBlue)
        Next
        ' Stage-dependent members are refreshed only when active at stage i. Walls, slabs,
        ' foundations, tunnel linings and buildings also get the stage and the extrude-view
        ' setting.
        For t = 0 To ExtrudedVolumes.Count - 1
            If ExtrudedVolumes(t).isActive(i) Then
                ExtrudedVolumes(t).updateGraphics_Mesh()
            End If
        Next
        For r = 0 To walls.Count - 1
            If walls(r).isActive(i) Then
                walls(r).updateGraphics_Mesh(i, Project.ModelProperties.extrudeView)
                walls(r).updateGraphics_Mesh_Loads(OffsetY, OffsetX, i)
            End If
        Next
        For t = 0 To SecondaryBeams.Count - 1
            If SecondaryBeams(t).isActive(i) Then
                SecondaryBeams(t).updateGraphics_Mesh()
            End If
        Next
        For t = 0 To StrutBeams.Count - 1
            If StrutBeams(t).isActive(i) Then
                StrutBeams(t).updateGraphics_Mesh()
            End If
        Next

        For t = 0 To Slabs2.Count - 1
            If Slabs2(t).isActive(i) Then
                Slabs2(t).updateGraphics_Mesh(i, Project.ModelProperties.extrudeView)
                Slabs2(t).updateGraphics_Mesh_Loads(OffsetY, OffsetX, i)
            End If
        Next
        For t = 0 To Anchors.Count - 1
            If Anchors(t).isActive(i) Then Anchors(t).updateGraphics_Mesh()
        Next
        For t = 0 To Tiebacks.Count - 1
            If Tiebacks(t).IsActive(i) Then Tiebacks(t).updateGraphics_Mesh()
        Next
        ' Generic beams, foundations, piles and train tracks are refreshed with no stage check.
        For t = 0 To GenericBeams.Count - 1
            GenericBeams(t).updateGraphics_Mesh()
        Next
        For t = 0 To Foundations.Count - 1
            Foundations(t).updateGraphics_Mesh(i, Project.ModelProperties.extrudeView)
        Next
        For t = 0 To Piles.Count - 1
            Piles(t).updateGraphics_Mesh()
        Next
        For t = 0 To Slabs3.Count - 1
            If Slabs3(t).isActive(i) Then Slabs3(t).updateGraphics_Mesh(i, Project.ModelProperties.extrudeView)
        Next
        For t = 0 To SecondaryTiebacks.Count - 1
            If SecondaryTiebacks(t).IsActive(i) Then SecondaryTiebacks(t).updateGraphics_Mesh()
        Next
        For t = 0 To TrainTracks.Count - 1
            TrainTracks(t).updateGraphics_Mesh()
        Next
        For t = 0 To Buildings.Count - 1
            If Buildings(t).isActive(i) Then Buildings(t).updateGraphics_Mesh(i, Project.ModelProperties.extrudeView)
        Next

    End Sub
    ''' <summary>
    ''' Marks the soil elements that take a new material at stage actStg and stores the Sleeves
    ''' colour of that new material. ElementId is one-based, hence the minus one. If an element lies
    ''' in several changing zones, the zone later in SoilZones overwrites the earlier one.
    ''' </summary>
    Public Sub Update3DFEMmesh_soilzones(ByRef soilElementChanged() As Boolean, ByRef soilElementNewColor() As System.Drawing.Color, ByRef actStg As Integer)


        For i = 0 To SoilZones.Count - 1
            If SoilZones(i).MatChange(actStg) Then
                For j = 0 To SoilZones(i).volume.volumeElements.Count - 1
                    soilElementChanged(SoilZones(i).volume.volumeElements(j).ElementId - 1) = True
                    soilElementNewColor(SoilZones(i).volume.volumeElements(j).ElementId - 1) = Project.Sleeves(SoilZones(i).MatIdChange(actStg)).Color
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Overload that stores the new material id instead of a colour, using the same marking rule
    ''' and overwrite order as the colour version.
    ''' </summary>
    Public Sub Update3DFEMmesh_soilzones(ByRef soilElementChanged() As Boolean, ByRef soilElementNewMaterial() As Integer, ByRef actStg As Integer)


        For i = 0 To SoilZones.Count - 1
            If SoilZones(i).MatChange(actStg) Then
                For j = 0 To SoilZones(i).volume.volumeElements.Count - 1
                    soilElementChanged(SoilZones(i).volume.volumeElements(j).ElementId - 1) = True
                    soilElementNewMaterial(SoilZones(i).volume.volumeElements(j).ElementId - 1) = SoilZones(i).MatIdChange(actStg)
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Draws the mesh for stage actStg from the objects already built by update3DFEMmesh. Each
    ''' member group is skipped when its hide flag is set, and stage-dependent groups are also
    ''' filtered by isActive.
    ''' </summary>
    Public Sub render3DFEMmesh(ByRef actStg As Integer)
        'soilElementChanged stores the elements whose color should be changed according to material id change
        Dim soilElementChanged(TetraElements.Count - 1) As Boolean
        Dim soilElementNewColor(TetraElements.Count - 1) As System.Drawing.Color

        Update3DFEMmesh_soilzones(soilElementChanged, soilElementNewColor, actStg)

        ' HideSoil is tested once per cached soil object. Each object gets its wireframe drawn
        ' first, then its lit surface.
        For q = 0 To GraphicsObjects.Count - 1
            If Not CountryLookup.Project3D.ModelProperties.HideSoil Then
                GraphicsObjects(q).drawWire()
                GraphicsObjects(q).drawGraphicsLight()
            End If
        Next

        ' Plane, linear and point loads share one hide flag and are drawn without a stage check.
        ' Area loads below are always considered but are drawn only when active at actStg.
        If Not Project.ModelProperties.HidePlaneLoadsSoil Then
            For s = 0 To PlaneLoads.Count - 1
                PlaneLoads(s).renderGraphics()
            Next
            For s = 0 To LinearLoads.Count - 1
                LinearLoads(s).renderGraphics()
            Next
            For s = 0 To PointLoads.Count - 1
                PointLoads(s).renderGraphics()
            Next

        End If
        For s = 0 To AreaLoads.Count - 1
            If AreaLoads(s).isActive(actStg) Then AreaLoads(s).renderGraphics()
        Next


        For s = 0 To ExtrudedVolumes.Count - 1
            If ExtrudedVolumes(s).isActive(actStg) Then
                ExtrudedVolumes(s).renderGraphics_Mesh()
            End If
        Next
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationWalls Then
            For s = 0 To walls.Count - 1
                If walls(s).isActive(actStg) Then
                    walls(s).renderGraphics_Mesh()
                    walls(s).renderGraphics_Mesh_Loads(actStg)
                End If
            Next
        End If

        If Not CountryLookup.Project3D.ModelProperties.HideExcavationWalers Then
            For s = 0 To SecondaryBeams.Count - 1
                If SecondaryBeams(s).isActive(actStg) Then
                    SecondaryBeams(s).renderGraphics_Mesh()
                End If
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationStruts Then
            For s = 0 To StrutBeams.Count - 1
                If StrutBeams(s).isActive(actStg) Then
                    StrutBeams(s).renderGraphics_Mesh()
                End If
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationSlabs Then
            For s = 0 To Slabs2.Count - 1
                If Slabs2(s).isActive(actStg) Then
                    Slabs2(s).renderGraphics_Mesh()
                    Slabs2(s).renderGraphics_Mesh_Loads(actStg)
                End If
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationAnchors Then
            For s = 0 To Anchors.Count - 1
                If Anchors(s).isActive(actStg) Then
                    Anchors(s).renderGraphics_Mesh()
                End If
            Next
        End If
        ' Tiebacks are governed by the same hide flag as anchors, and generic beams below by the
        ' walls flag.
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationAnchors Then
            For s = 0 To Tiebacks.Count - 1
                If Tiebacks(s).IsActive(actStg) Then
                    Tiebacks(s).renderGraphics_Mesh()
                End If
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationWalls Then
            For s = 0 To GenericBeams.Count - 1
                GenericBeams(s).renderGraphics_Mesh()
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideFoundations Then
            For s = 0 To Foundations.Count - 1
                Foundations(s).renderGraphics_Mesh()
            Next
        End If
        ' Piles have no hide flag and are drawn whenever they are active at the stage.
        For s = 0 To Piles.Count - 1
            If Piles(s).isActive(actStg) Then
                Piles(s).renderGraphics_Mesh()
            End If
        Next
        If Not CountryLookup.Project3D.ModelProperties.HideTunnelLinings Then
            For s = 0 To Slabs3.Count - 1
                If Slabs3(s).isActive(actStg) Then
                    Slabs3(s).renderGraphics_Mesh()
                End If
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideBolts Then
            For s = 0 To SecondaryTiebacks.Count - 1
                If SecondaryTiebacks(s).IsActive(actStg) Then SecondaryTiebacks(s).renderGraphics_Mesh()
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideTrainTracks Then
            For i = 0 To TrainTracks.Count - 1
                TrainTracks(i).renderGraphics_Mesh()
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideBuildings Then
            For s = 0 To Buildings.Count - 1
                If Buildings(s).isActive(actStg) Then
                    Buildings(s).renderGraphics_Mesh()
                End If
            Next
        End If
        ' The water table is drawn after all other objects, with opacity, and only when a surface
        ' exists at the stage index.
        If Not Project.ModelProperties.HideWaterTable Then
            If WaterSurfaces.Count - 1 >= actStg Then
                WaterSurfaces(actStg).renderGraphicsOpacity()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws result views for stage actStg. Soil, plane loads, area loads and members follow the
    ''' same hide flags as the mesh view. Linear loads, point loads and train tracks are not drawn
    ''' here.
    ''' </summary>
    Public Sub render3DFEMpost(ByRef actStg As Integer)
        'soilElementChanged stores the elements whose color should be changed according to material id change
        Dim soilElementChanged(TetraElements.Count - 1) As Boolean
        Dim soilElementNewColor(TetraElements.Count - 1) As System.Drawing.Color

        Update3DFEMmesh_soilzones(soilElementChanged, soilElementNewColor, actStg)

        ' With no selected node (-1), the cached soil objects from update3DFEMmesh are drawn lit.
        ' Otherwise, the objects in GraphicsObjects2 are drawn with drawgraphicsAuto.
        If UnitConversions.SelectedNode = -1 Then
            For q = 0 To GraphicsObjects.Count - 1
                If Not CountryLookup.Project3D.ModelProperties.HideSoil Then
                    GraphicsObjects(q).drawWire()
                    GraphicsObjects(q).drawGraphicsLight()
                End If
            Next
        Else
            For q = 0 To GraphicsObjects2.Count - 1
                If Not CountryLookup.Project3D.ModelProperties.HideSoil Then
                    GraphicsObjects2(q).drawWire()
                    GraphicsObjects2(q).drawgraphicsAuto()
                End If
            Next
        End If

        ' The plane section is drawn only when it is switched on and has been created. It receives
        ' every tetra element together with the stage.
        If ShowPlaneSection And IsNothing(PlaneSection) = False Then PlaneSection.renderGraphics(TetraElements, actStg)

        If Not Project.ModelProperties.HidePlaneLoadsSoil Then
            For s = 0 To PlaneLoads.Count - 1
                PlaneLoads(s).renderGraphics()
            Next
        End If
        For s = 0 To AreaLoads.Count - 1
            If AreaLoads(s).isActive(actStg) Then AreaLoads(s).renderGraphics()
        Next


        For s = 0 To ExtrudedVolumes.Count - 1
        Next
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationWalls Then
            For s = 0 To walls.Count - 1
                If walls(s).isActive(actStg) Then
                    walls(s).renderGraphics_Post()
                End If
            Next
        End If

        If Not CountryLookup.Project3D.ModelProperties.HideExcavationWalers Then
            For s = 0 To SecondaryBeams.Count - 1
                If SecondaryBeams(s).isActive(actStg) Then
                    ' ActiveBeamStage = -1 selects the plain mesh drawing for beam-like members;
                    ' any other value selects their post drawing. The same switch is used for
                    ' struts, tiebacks, anchors, generic beams, piles and bolts.
                    If FeModelImporter.ActiveBeamStage = -1 Then
                        SecondaryBeams(s).renderGraphics_Mesh()
                    Else
                        SecondaryBeams(s).renderGraphics_Post()
                    End If
                End If
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationStruts Then
            For s = 0 To StrutBeams.Count - 1
                If StrutBeams(s).isActive(actStg) Then
                    If FeModelImporter.ActiveBeamStage = -1 Then
                        StrutBeams(s).renderGraphics_Mesh()
                    Else
                        StrutBeams(s).renderGraphics_Post()
                    End If
                End If
            Next
        End If
        ' Walls, slabs and tunnel linings are always drawn with their post drawing, whatever
        ' ActiveBeamStage holds.
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationSlabs Then
            For s = 0 To Slabs2.Count - 1
                If Slabs2(s).isActive(actStg) Then
                    Slabs2(s).renderGraphics_Post()
                End If
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationAnchors Then
            For s = 0 To Tiebacks.Count - 1
                If Tiebacks(s).IsActive(actStg) Then
                    If FeModelImporter.ActiveBeamStage = -1 Then
                        Tiebacks(s).renderGraphics_Mesh()
                    Else
                        Tiebacks(s).renderGraphics_Post()
                    End If
                End If
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationAnchors Then
            For s = 0 To Anchors.Count - 1
                If Anchors(s).isActive(actStg) Then
                    If FeModelImporter.ActiveBeamStage = -1 Then
                        Anchors(s).renderGraphics_Mesh()
                    Else
                        Anchors(s).renderGraphics_Post()
                    End If
                End If
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationWalls Then
            For s = 0 To GenericBeams.Count - 1
                If FeModelImporter.ActiveBeamStage = -1 Then
                    GenericBeams(s).renderGraphics_Mesh()
                Else
                    GenericBeams(s).renderGraphics_Post()
                End If
            Next
        End If
        ' Foundations and buildings get the stage and this importer for their post drawing.
        ' Foundations are drawn without a stage activity check.
        If Not CountryLookup.Project3D.ModelProperties.HideFoundations Then
            For s = 0 To Foundations.Count - 1
                Foundations(s).renderGraphics_Post(actStg, Me)
            Next
        End If
        For s = 0 To Piles.Count - 1
            If Piles(s).isActive(actStg) Then
                If FeModelImporter.ActiveBeamStage = -1 Then
                    Piles(s).renderGraphics_Mesh()
                Else
                    Piles(s).renderGraphics_Post()
                End If
            End If
        Next
        If Not CountryLookup.Project3D.ModelProperties.HideTunnelLinings Then
            For s = 0 To Slabs3.Count - 1
                If Slabs3(s).isActive(actStg) Then
                    Slabs3(s).renderGraphics_Post()
                End If
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideBolts Then
            For s = 0 To SecondaryTiebacks.Count - 1
                If SecondaryTiebacks(s).IsActive(actStg) Then
                    If FeModelImporter.ActiveBeamStage = -1 Then
                        SecondaryTiebacks(s).renderGraphics_Mesh()
                    Else
                        SecondaryTiebacks(s).renderGraphics_Post()
                    End If
                End If
            Next
        End If
        If Not CountryLookup.Project3D.ModelProperties.HideBuildings Then
            For s = 0 To Buildings.Count - 1
                If Buildings(s).isActive(actStg) Then
                    Buildings(s).renderGraphics_Post(actStg, Me)
                End If
            Next
        End If
        ' As in the mesh view, the water surface for the stage is drawn last, only if one exists
        ' at that index.
        If Not Project.ModelProperties.HideWaterTable Then
            If WaterSurfaces.Count - 1 >= actStg Then
                WaterSurfaces(actStg).renderGraphicsOpacity()
            End If
        End If
    End Sub

End Class
