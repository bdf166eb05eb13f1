Partial Friend Class FeModelImporter



    'EXCAVATION information

    'Neos kwdika

    Public Sub ApplyPropertiesonSoils()


        ' Each element's material is picked by testing its centroid against the soil volumes. An
        ' element that straddles a layer boundary therefore takes the material of the volume
        ' holding its centroid.
        For i = 0 To TetraElements.Count - 1

            Dim ix As Integer
            ' ix is a zero-based material id. Project.Sleeves is always read at ix + 1, so
            ' material 0 reads Sleeves(1).
            ix = getSoilId(TetraElements(i).CentroidX, TetraElements(i).CentroidY, TetraElements(i).CentroidZ)

            TetraElements(i).PermeabilityX = Project.Sleeves(ix + 1).ShearStiffnessX * 1.0# * 1.0#
            TetraElements(i).PermeabilityY = Project.Sleeves(ix + 1).ShearStiffnessX * 1.0# * 1.0#
            TetraElements(i).PermeabilityZ = Project.Sleeves(ix + 1).ShearStiffnessZ * 1.0# * 1.0#
            TetraElements(i).Density = Project.Sleeves(ix + 1).GetDensity()
            ' MaterialId keeps the zero-based id, so any later colour lookup through it must add
            ' the same + 1 offset.
            TetraElements(i).MaterialId = ix

            ' Ko comes from a second, separate search over Volumes with the same centroid. Like
            ' the id, it comes from the first volume that contains the centroid.
            TetraElements(i).RestEarthPressureCoefficient = getSoilKo(TetraElements(i).CentroidX, TetraElements(i).CentroidY, TetraElements(i).CentroidZ)

            ' The negative sign points the body load down the z axis. Its size scales with the
            ' sleeve's total unit weight.
            TetraElements(i).BodyLoadZ = -Project.Sleeves(ix + 1).UnitWeightTotal * Project.GeneralInfo.v
        Next
    End Sub

    ''' <summary>
    ''' Returns the matid of the first volume that contains the point. Where volumes overlap, list
    ''' order decides.
    ''' </summary>
    Function getSoilId(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Integer

        For i = 0 To Volumes.Count - 1

            If Volumes(i).pointInVolume(x, y, z) Then Return Volumes(i).matid

        Next i
        ' When no volume contains the point, a message box is shown for that element and material
        ' 0 is used, so the caller carries on.
        MsgBox("Error in soil info at point " & x & "," & y & "," & z & " please check input file")
        Return 0
    End Function
    ''' <summary>
    ''' Uses the same first-match search as getSoilId, but returns the volume's earth pressure
    ''' coefficient.
    ''' </summary>
    Function getSoilKo(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Double

        For i = 0 To Volumes.Count - 1

            If Volumes(i).pointInVolume(x, y, z) Then Return Volumes(i).EarthPressureCoefficient

        Next i
        ' When no volume matches, a message box is shown and a fixed default coefficient is
        ' returned instead.
        MsgBox("Error in soil info at point " & x & "," & y & "," & z & " please check input file")
        Return 0.42
    End Function
    ''' <summary>
    ''' Must run before DefineElementActivity, because renormalizeIntersectingTangentVolumes writes
    ''' into the Active arrays allocated here.
    ''' </summary>
    Public Sub DefineNodeActivity()

        For i = 0 To Nodes2.Count - 1

            ' ReDim Active(Nstages) gives Nstages + 1 slots, indexes 0 to Nstages, one per stage
            ' including stage 0. Any existing flags are discarded.
            ReDim Nodes2(i).Active(Nstages)

        Next

        For j = 0 To Nstages

            For i = 0 To Nodes2.Count - 1

                ' Each node is evaluated on its own for every stage. The result for an earlier
                ' stage does not carry over to the next.
                Nodes2(i).Active(j) = DefineSpecificNodeActivity(Nodes2(i).x, Nodes2(i).y, Nodes2(i).z, j)

            Next i

        Next j

    End Sub

    ''' <summary>
    ''' A node is inactive if it lies above the stage's surface, or inside any excavation volume
    ''' active at that stage. Otherwise it is active.
    ''' </summary>
    Function DefineSpecificNodeActivity(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef stage As Integer)


        ' Surfaces needs an entry for every stage from 0 to Nstages, since it is indexed without a
        ' count check.
        If Surfaces(stage).pointaboveSurface(x, y, z) Then Return False

        For i = 0 To ExcavationVolumes.Count - 1

            ' AndAlso short-circuits, so the box test runs only for excavations active at this
            ' stage. The exact volume test runs only for points inside the box.
            If ExcavationVolumes(i).isActive(stage) AndAlso ExcavationVolumes(i).InExternalBox(x, y, z) Then

                ' Nodes use pointInVolumeExcludeSurface, whereas elements in
                ' DefineSpecificElementActivity use pointInVolume on their centroid.
                If ExcavationVolumes(i).pointInVolumeExcludeSurface(x, y, z) Then Return False

            End If

        Next i

        Return True

    End Function
    ''' <summary>
    ''' Element activity is decided from each tetra's centroid alone, so an element is kept or
    ''' removed as a whole.
    ''' </summary>
    Public Sub DefineElementActivity()

        For i = 0 To TetraElements.Count - 1

            ReDim TetraElements(i).Active(Nstages)

        Next

        For j = 0 To Nstages

            For i = 0 To TetraElements.Count - 1

                TetraElements(i).Active(j) = DefineSpecificElementActivity(TetraElements(i).CentroidX, TetraElements(i).CentroidY, TetraElements(i).CentroidZ, j)

            Next i

        Next j

        ' Runs only after every element flag is set. For each stage, it switches off any node that
        ' no active element uses.
        renormalizeIntersectingTangentVolumes()

    End Sub

    ''' <summary>
    ''' Each structural collection works out its own activity over stages 0 to Nstages.
    ''' </summary>
    Public Sub DefineStructuralNodesElementsActivity()

        For i = 0 To ExtrudedVolumes.Count - 1

            ExtrudedVolumes(i).defineActivity(Nstages)

        Next

        For i = 0 To walls.Count - 1

            walls(i).defineActivity(Nstages)

        Next

        For i = 0 To Slabs2.Count - 1

            Slabs2(i).defineActivity(Nstages)

        Next


        For i = 0 To Foundations.Count - 1

            Foundations(i).defineActivity(Nstages)

        Next


        For i = 0 To Slabs3.Count - 1

            Slabs3(i).defineActivity(Nstages)

        Next

        For i = 0 To Buildings.Count - 1

            Buildings(i).defineActivity(Nstages)

        Next


    End Sub
    ''' <summary>
    ''' Wall and slab geometry is rebuilt first. Then the coordinates of every tetra node are
    ''' refreshed from Nodes.
    ''' </summary>
    Public Sub ConstructModifiedGeometry()

        For i = 0 To walls.Count - 1

            walls(i).ConstructModifiedGeometry()

        Next

        For i = 0 To Slabs2.Count - 1

            Slabs2(i).ConstructModifiedGeometry()

        Next

        For i = 0 To Slabs3.Count - 1

            Slabs3(i).ConstructModifiedGeometry()

        Next

        For i = 0 To TetraElements.Count - 1

            ' Node ids are one-based while Nodes is zero-based, so id 5 reads Nodes(4). All ten
            ' node references of each element are copied the same way.
            TetraElements(i).Node1.x = Nodes(TetraElements(i).Node1.id - 1).x
            TetraElements(i).Node1.y = Nodes(TetraElements(i).Node1.id - 1).y
            TetraElements(i).Node1.z = Nodes(TetraElements(i).Node1.id - 1).z

            TetraElements(i).Node2.x = Nodes(TetraElements(i).Node2.id - 1).x
            TetraElements(i).Node2.y = Nodes(TetraElements(i).Node2.id - 1).y
            TetraElements(i).Node2.z = Nodes(TetraElements(i).Node2.id - 1).z

            TetraElements(i).Node3.x = Nodes(TetraElements(i).Node3.id - 1).x
            TetraElements(i).Node3.y = Nodes(TetraElements(i).Node3.id - 1).y
            TetraElements(i).Node3.z = Nodes(TetraElements(i).Node3.id - 1).z

            TetraElements(i).Node4.x = Nodes(TetraElements(i).Node4.id - 1).x
            TetraElements(i).Node4.y = Nodes(TetraElements(i).Node4.id - 1).y
            TetraElements(i).Node4.z = Nodes(TetraElements(i).Node4.id - 1).z

            TetraElements(i).Node5.x = Nodes(TetraElements(i).Node5.id - 1).x
            TetraElements(i).Node5.y = Nodes(TetraElements(i).Node5.id - 1).y
            TetraElements(i).Node5.z = Nodes(TetraElements(i).Node5.id - 1).z

            TetraElements(i).Node6.x = Nodes(TetraElements(i).Node6.id - 1).x
            TetraElements(i).Node6.y = Nodes(TetraElements(i).Node6.id - 1).y
            TetraElements(i).Node6.z = Nodes(TetraElements(i).Node6.id - 1).z

            TetraElements(i).Node7.x = Nodes(TetraElements(i).Node7.id - 1).x
            TetraElements(i).Node7.y = Nodes(TetraElements(i).Node7.id - 1).y
            TetraElements(i).Node7.z = Nodes(TetraElements(i).Node7.id - 1).z

            TetraElements(i).Node8.x = Nodes(TetraElements(i).Node8.id - 1).x
            TetraElements(i).Node8.y = Nodes(TetraElements(i).Node8.id - 1).y
            TetraElements(i).Node8.z = Nodes(TetraElements(i).Node8.id - 1).z

            TetraElements(i).Node9.x = Nodes(TetraElements(i).Node9.id - 1).x
            TetraElements(i).Node9.y = Nodes(TetraElements(i).Node9.id - 1).y
            TetraElements(i).Node9.z = Nodes(TetraElements(i).Node9.id - 1).z

            TetraElements(i).Node10.x = Nodes(TetraElements(i).Node10.id - 1).x
            TetraElements(i).Node10.y = Nodes(TetraElements(i).Node10.id - 1).y
            TetraElements(i).Node10.z = Nodes(TetraElements(i).Node10.id - 1).z

        Next
    End Sub
    ''' <summary>
    ''' Only switches nodes off. A node made inactive by DefineSpecificNodeActivity is never turned
    ''' back on here.
    ''' </summary>
    Public Sub renormalizeIntersectingTangentVolumes()

        For j = 0 To Nstages

            Dim usedNodes() As Boolean
            ' A fresh array for each stage starts all False, so marks from one stage do not leak
            ' into the next. It is indexed by id - 1, so node ids must run from 1 to Nodes2.Count.
            ReDim usedNodes(Nodes2.Count - 1)

            For i = 0 To TetraElements.Count - 1

                ' Inactive elements mark nothing. A node shared by an active and an inactive
                ' element still counts as used.
                If TetraElements(i).Active(j) Then

                    usedNodes(TetraElements(i).Node1.id - 1) = True
                    usedNodes(TetraElements(i).Node2.id - 1) = True
                    usedNodes(TetraElements(i).Node3.id - 1) = True
                    usedNodes(TetraElements(i).Node4.id - 1) = True
                    usedNodes(TetraElements(i).Node5.id - 1) = True
                    usedNodes(TetraElements(i).Node6.id - 1) = True
                    usedNodes(TetraElements(i).Node7.id - 1) = True
                    usedNodes(TetraElements(i).Node8.id - 1) = True
                    usedNodes(TetraElements(i).Node9.id - 1) = True
                    usedNodes(TetraElements(i).Node10.id - 1) = True

                End If

            Next i


            For i = 0 To Nodes2.Count - 1

                ' Example: at stage 2, if every element using node id 12 is inactive,
                ' usedNodes(11) stays False. Nodes2(11).Active(2) is then set False even if
                ' DefineSpecificNodeActivity had kept it.
                If Not usedNodes(i) Then

                    Nodes2(i).Active(j) = False

                End If

            Next i

        Next j

    End Sub

    ''' <summary>
    ''' Applies the same rules as DefineSpecificNodeActivity to an element centroid, but with the
    ''' full pointInVolume test.
    ''' </summary>
    Function DefineSpecificElementActivity(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef stage As Integer)

        If Surfaces(stage).pointaboveSurface(x, y, z) Then Return False

        For i = 0 To ExcavationVolumes.Count - 1

            If ExcavationVolumes(i).isActive(stage) AndAlso ExcavationVolumes(i).InExternalBox(x, y, z) Then

                If ExcavationVolumes(i).pointInVolume(x, y, z) Then Return False

            End If

        Next i

        Return True

    End Function

    ''' <summary>
    ''' Each secondary beam and then each strut appends its messages to one shared list.
    ''' </summary>
    Public Sub checkWarningsSystem()

        ' CHECKS IF SYSTEM IS LEGIT OR SENSELESS
        Dim warnings As New List(Of String)

        For i = 0 To SecondaryBeams.Count - 1

            SecondaryBeams(i).checkWarnings(warnings)

        Next i

        For i = 0 To StrutBeams.Count - 1

            StrutBeams(i).checkWarnings(warnings)

        Next i

    End Sub

    ''' <summary>
    ''' Rebuilds the preprocessing graphics for one stage. render3DFEMpreprocessing then draws them,
    ''' and both calls must get the same stage.
    ''' </summary>
    Public Sub update3DFEMpreprocessing(ByRef stage As Integer)

        ' TO BE CALLED BY PROJECT3D ROUTINE

        If CountryLookup.Project3D.SoilStratigraphy.StratigraphyType = 1 Then

            ' Geo-model graphics are rebuilt only for stratigraphy type 1.
            ' render3DFEMpreprocessing uses the same test before drawing them.
            CountryLookup.Project3D.SoilStratigraphy.GEOmodel.updategraphics()

        End If

        ' Surfaces is indexed without a bounds check, unlike WaterSurfaces just below.
        Surfaces(stage).updateGraphics(Drawing.Color.LightGoldenrodYellow, 0.3)

        ' A stage past the last water surface gets no water-table graphics.
        If WaterSurfaces.Count - 1 >= stage Then

            WaterSurfaces(stage).updateGraphics(Drawing.Color.Aqua, 0.2)

        End If


        For i = 0 To Volumes.Count - 1

            ' Volume colour uses the same matid + 1 offset into Project.Sleeves as
            ' ApplyPropertiesonSoils.
            Volumes(i).updateGraphics(Project.Sleeves(Volumes(i).matid + 1).Color)

        Next i

        For i = 0 To PlaneLoads.Count - 1

            ' Every load receives OffsetY before OffsetX, plus the stage, and builds its own
            ' graphics from them.
            PlaneLoads(i).updateGraphics(OffsetY, OffsetX, stage, Drawing.Color.Red)

        Next i


        For i = 0 To LinearLoads.Count - 1

            LinearLoads(i).updateGraphics(OffsetY, OffsetX, stage, Drawing.Color.Red)

        Next i

        For i = 0 To PointLoads.Count - 1

            PointLoads(i).updateGraphics(OffsetY, OffsetX, stage, Drawing.Color.Red)

        Next i


        For i = 0 To SoilZones.Count - 1

            SoilZones(i).updateGraphics(stage)

        Next i

        For i = 0 To ExtrudedVolumes.Count - 1

            ' Extruded volumes that are inactive at this stage are not rebuilt, so they keep their
            ' previous graphics.
            If ExtrudedVolumes(i).isActive(stage) Then

                ExtrudedVolumes(i).updateGraphics(ExtrudedVolumes(i).Mycolor)

            End If

        Next

        For i = 0 To walls.Count - 1

            ' Walls and Slabs2 each take three calls: the base shape, then the holes for this
            ' stage, then the mesh and loads.
            walls(i).updateGraphics_Pre()
            walls(i).updateGraphics_Pre_Holes(stage)
            walls(i).updateGraphics_Mesh_Loads(OffsetY, OffsetX, stage)

        Next

        For i = 0 To SecondaryBeams.Count - 1

            SecondaryBeams(i).updateGraphics_Pre()

        Next i


        For i = 0 To StrutBeams.Count - 1

            StrutBeams(i).updateGraphics_Pre()

        Next i

        For i = 0 To Slabs2.Count - 1

            Slabs2(i).updateGraphics_Pre()
            Slabs2(i).updateGraphics_Pre_Holes(stage)
            Slabs2(i).updateGraphics_Mesh_Loads(OffsetY, OffsetX, stage)

        Next

        For i = 0 To Anchors.Count - 1

            Anchors(i).updateGraphics_Pre()

        Next i

        For i = 0 To Tiebacks.Count - 1

            Tiebacks(i).updateGraphics_Pre()

        Next i

        For i = 0 To GenericBeams.Count - 1

            GenericBeams(i).updateGraphics_Pre()

        Next i

        For i = 0 To Foundations.Count - 1

            Foundations(i).updateGraphics_Pre()

        Next i

        For i = 0 To Piles.Count - 1

            Piles(i).updateGraphics_Pre()

        Next i

        For i = 0 To Slabs3.Count - 1

            Slabs3(i).updateGraphics_Pre()

        Next i

        For i = 0 To SecondaryTiebacks.Count - 1

            SecondaryTiebacks(i).updateGraphics_Pre()

        Next i

        For i = 0 To TrainTracks.Count - 1

            TrainTracks(i).updateGraphics_Pre()

        Next i

        For i = 0 To Buildings.Count - 1

            Buildings(i).updateGraphics_Pre()

        Next i

    End Sub
    ''' <summary>
    ''' Draws what update3DFEMpreprocessing built for the same stage. Most categories can be hidden
    ''' by a ModelProperties flag.
    ''' </summary>
    Public Sub render3DFEMpreprocessing(ByRef stage As Integer)

        ' TO BE CALLED BY PROJECT3D ROUTINE
        If CountryLookup.Project3D.SoilStratigraphy.StratigraphyType = 1 Then

            CountryLookup.Project3D.SoilStratigraphy.GEOmodel.rendergraphics()

        End If


        For i = 0 To ExtrudedVolumes.Count - 1

            If ExtrudedVolumes(i).isActive(stage) Then

                ExtrudedVolumes(i).renderGraphics()

            End If

        Next

        ' The structural hide flags come from CountryLookup.Project3D.ModelProperties. The load,
        ' water and soil flags further down come from Project.ModelProperties.
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationWalls Then

            For i = 0 To walls.Count - 1

                If walls(i).isActive(stage) Then

                    walls(i).renderGraphics_Pre()
                    walls(i).renderGraphics_Mesh_Loads(stage)

                End If

            Next

        End If

        If Not CountryLookup.Project3D.ModelProperties.HideExcavationSlabs Then
            For i = 0 To Slabs2.Count - 1

                If Slabs2(i).isActive(stage) Then

                    Slabs2(i).renderGraphics_Pre()
                    Slabs2(i).renderGraphics_Mesh_Loads(stage)

                End If

            Next

        End If
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationWalers Then

            For i = 0 To SecondaryBeams.Count - 1

                If SecondaryBeams(i).isActive(stage) Then

                    SecondaryBeams(i).renderGraphics_Pre()

                End If

            Next i

        End If

        If Not CountryLookup.Project3D.ModelProperties.HideExcavationStruts Then

            For i = 0 To StrutBeams.Count - 1

                If StrutBeams(i).isActive(stage) Then

                    StrutBeams(i).renderGraphics_Pre()

                End If

            Next i

        End If


        If Not CountryLookup.Project3D.ModelProperties.HideExcavationAnchors Then

            For i = 0 To Anchors.Count - 1


                If Anchors(i).isActive(stage) Then


                    Anchors(i).renderGraphics_Pre()


                End If


            Next


        End If


        ' Tiebacks are hidden by the same HideExcavationAnchors flag as anchors.
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationAnchors Then

            For i = 0 To Tiebacks.Count - 1


                If Tiebacks(i).IsActive(stage) Then


                    Tiebacks(i).renderGraphics_Pre()

                End If


            Next


        End If


        ' Generic beams follow the walls flag and are drawn without a stage check. Foundations,
        ' train tracks and buildings below are not filtered by stage either.
        If Not CountryLookup.Project3D.ModelProperties.HideExcavationWalls Then
            For i = 0 To GenericBeams.Count - 1
                GenericBeams(i).renderGraphics_Pre()
            Next i
        End If

        If Not CountryLookup.Project3D.ModelProperties.HideFoundations Then
            For i = 0 To Foundations.Count - 1
                Foundations(i).renderGraphics_Pre()
            Next i
        End If

        ' Piles have no hide flag, so only their activity at this stage decides whether they are
        ' drawn.
        For i = 0 To Piles.Count - 1
            If Piles(i).isActive(stage) Then
                Piles(i).renderGraphics_Pre()
            End If
        Next i

        If Not CountryLookup.Project3D.ModelProperties.HideTunnelLinings Then
            For i = 0 To Slabs3.Count - 1

                If Slabs3(i).isActive(stage) Then
                    Slabs3(i).renderGraphics_Pre()
                End If

            Next i
        End If

        If Not CountryLookup.Project3D.ModelProperties.HideBolts Then
            For i = 0 To SecondaryTiebacks.Count - 1

                If SecondaryTiebacks(i).IsActive(stage) Then
                    SecondaryTiebacks(i).renderGraphics_Pre()
                End If

            Next i
        End If

        If Not CountryLookup.Project3D.ModelProperties.HideTrainTracks Then
            For i = 0 To TrainTracks.Count - 1
                TrainTracks(i).renderGraphics_Pre()
            Next i
        End If

        If Not CountryLookup.Project3D.ModelProperties.HideBuildings Then
            For i = 0 To Buildings.Count - 1

                Buildings(i).renderGraphics_Pre()

            Next i
        End If

        ' Soil zones take the stage and have no hide flag.
        For i = 0 To SoilZones.Count - 1

            SoilZones(i).renderGraphics(stage)

        Next

        If Not Project.ModelProperties.HidePlaneLoadsSoil Then

            For i = 0 To PlaneLoads.Count - 1

                If PlaneLoads(i).isActive(stage) Then

                    PlaneLoads(i).renderGraphics()
                End If

            Next

            For i = 0 To LinearLoads.Count - 1

                If LinearLoads(i).isActive(stage) Then

                    LinearLoads(i).renderGraphics()

                End If

            Next

            For i = 0 To PointLoads.Count - 1

                If PointLoads(i).isActive(stage) Then

                    PointLoads(i).renderGraphics()

                End If

            Next

        End If
        If Not Project.ModelProperties.HideWaterTable Then

            ' Uses the same bounds guard as update3DFEMpreprocessing, so stages without a water
            ' surface are skipped.
            If WaterSurfaces.Count - 1 >= stage Then
                WaterSurfaces(stage).renderGraphicsOpacity()
            End If

        End If
        ' The soil surface and layer volumes are drawn last. HideSoil also hides the layers,
        ' whatever HideLayers says.
        If Not Project.ModelProperties.HideSoil Then
            Surfaces(stage).renderGraphics()

            If Not Project.ModelProperties.HideLayers Then
                For i = 0 To Volumes.Count - 1

                    Volumes(i).renderGraphics()

                Next i
            End If
        End If
    End Sub
End Class
