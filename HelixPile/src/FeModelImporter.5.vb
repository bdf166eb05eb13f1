Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Adds point loads to foundation.slab for the single stage VN. Which loads are built depends
    ''' on footing.LoadType, and any LoadType other than 0, 1 or 2 adds nothing. Each component
    ''' array holds a value only at index VN, and isload is True only there, so every load created
    ''' here acts in that one stage. Vertical values are negated, so a positive pressure or axial
    ''' load becomes a negative vertical component.
    ''' </summary>
    Sub addPilegroupPointLoads(ByRef footing As FootingModule.Footing, ByRef VN As Integer, ByRef coeff As Double, ByRef foundation As FEfoundation3D)
        Select Case footing.LoadType
            Case 0 'single footing
                ' Dim a(Nstages) gives indices 0..Nstages. For example, with Nstages = 3 and VN =
                ' 2 each array has four entries, and only entry 2 is set below; the other stages
                ' stay zero.
                Dim loadsin(Nstages) As Double
                Dim loadhin(Nstages) As Double
                Dim loadvin(Nstages) As Double
                Dim Mxin(Nstages) As Double
                Dim Myin(Nstages) As Double
                Dim Tin(Nstages) As Double
                ' In this case every component is multiplied by coeff. For example, ShearX(VN) =
                ' 10 with coeff = 1.5 gives loadsin(VN) = 15.
                loadsin(VN) = footing.ShearX(VN) * coeff
                loadhin(VN) = footing.ShearY(VN) * coeff
                ' The sign is flipped: Pressures(VN) = 100 with coeff = 1 gives loadvin(VN) =
                ' -100.
                loadvin(VN) = -footing.Pressures(VN) * coeff
                Mxin(VN) = footing.MomentX(VN) * coeff
                Myin(VN) = footing.MomentY(VN) * coeff
                Tin(VN) = footing.Torsion(VN) * coeff
                Dim isload(Nstages) As Boolean
                isload(VN) = True
                Dim x(VN), y(VN) As Double
                Dim x0, y0 As Double
                ' The load point is the footing centre shifted by Width and Depth, rounded to a
                ' digit count read from BinaryResources. The load sits at the slab centroid level.
                x0 = Math.Round(footing.CenterX + footing.Width, BinaryResources.GetInt(19))
                y0 = Math.Round(footing.CenterY + footing.Depth, BinaryResources.GetInt(19))
                Call foundation.slab.AddPointLoad(New FEpointload3D(x0, y0, foundation.slab.CentroidZ, loadsin, loadhin, loadvin, Mxin, Myin, Tin, isload))

            Case 1 'archimedes
                ' Creates one resultant point load per entry in footing.MyLoads, built from that
                ' entry's critical values and without coeff.
                For i = 0 To footing.MyLoads.Count - 1
                    Dim loadsin(Nstages), loadhin(Nstages), loadvin(Nstages), Mxin(Nstages), Myin(Nstages), Tin(Nstages) As Double
                    Dim isload(Nstages) As Boolean
                    isload(VN) = True
                    Dim x(VN), y(VN) As Double
                    Dim x0, y0 As Double
                    ' Axial is negated in the same way as Pressures in case 0. Torsion is never
                    ' set in this case, so Tin stays zero.
                    loadvin(VN) = -footing.MyLoads(i).ReturnCriticalLoadAxial(VN)
                    loadhin(VN) = footing.MyLoads(i).ReturnCriticalLoadHorizontalyy(VN)
                    loadsin(VN) = footing.MyLoads(i).ReturnCriticalLoadHorizontalxx(VN)
                    Mxin(VN) = footing.MyLoads(i).MomentResults(VN)
                    Myin(VN) = footing.MyLoads(i).ExtraResultsH(VN)
                    x0 = footing.MyLoads(i).X : y0 = footing.MyLoads(i).Y
                    ' The entry's coordinates pass through SetCoordinatesX1Y1toGlobal and are then
                    ' rounded to the same digit count used in case 0.
                    footing.SetCoordinatesX1Y1toGlobal(x0, y0)
                    x0 = Math.Round(x0, BinaryResources.GetInt(19)) : y0 = Math.Round(y0, BinaryResources.GetInt(19))
                    Call foundation.slab.AddPointLoad(New FEpointload3D(x0, y0, foundation.slab.CentroidZ, loadsin, loadhin, loadvin, Mxin, Myin, Tin, isload))
                    ' Only sub-loads flagged isDynamicExcitation get an extra point load, placed
                    ' at the same rounded point as their parent entry.
                    For jv = 0 To footing.MyLoads(i).MyLoads.Count - 1
                        If footing.MyLoads(i).MyLoads(jv).isDynamicExcitation = True Then 'This is a Dynamic Kinematic excitation
                            ' New arrays are allocated so that the values written next never land
                            ' in arrays already handed to the previous AddPointLoad call. The
                            ' isload array is shared by all loads in this case.
                            loadsin = New Double(Nstages) {} : loadhin = New Double(Nstages) {} : loadvin = New Double(Nstages) {}
                            Mxin = New Double(Nstages) {} : Myin = New Double(Nstages) {} : Tin = New Double(Nstages) {}
                            loadsin(VN) = footing.MyLoads(i).MyLoads(jv).FX(VN)
                            loadhin(VN) = footing.MyLoads(i).MyLoads(jv).FY(VN)
                            loadvin(VN) = -footing.MyLoads(i).MyLoads(jv).FZ(VN)
                            Mxin(VN) = footing.MyLoads(i).MyLoads(jv).Mx(VN)
                            Myin(VN) = footing.MyLoads(i).MyLoads(jv).My(VN)
                            Call foundation.slab.AddPointLoad(New FEpointload3D(x0, y0, foundation.slab.CentroidZ, loadsin, loadhin, loadvin, Mxin, Myin, Tin, isload))
                        End If
                    Next
                Next

            ' Adds one resultant at the shifted footing centre, without coeff. It then adds one
            ' point load for every sub-load of every entry in MyLoads, with no dynamic-excitation
            ' filter.
            Case 2 'flexible capping beam
                Dim loadsin(Nstages), loadhin(Nstages), loadvin(Nstages), Mxin(Nstages), Myin(Nstages), Tin(Nstages) As Double
                Dim isload(Nstages) As Boolean
                isload(VN) = True
                Dim x(VN), y(VN) As Double
                Dim x0, y0 As Double
                loadsin(VN) = footing.ShearX(VN)
                loadhin(VN) = footing.ShearY(VN)
                loadvin(VN) = -footing.Pressures(VN)
                Mxin(VN) = footing.MomentX(VN)
                Myin(VN) = footing.MomentY(VN)
                Tin(VN) = footing.Torsion(VN)
                x0 = Math.Round(footing.CenterX + footing.Width, BinaryResources.GetInt(19)) : y0 = Math.Round(footing.CenterY + footing.Depth, BinaryResources.GetInt(19))
                Call foundation.slab.AddPointLoad(New FEpointload3D(x0, y0, foundation.slab.CentroidZ, loadsin, loadhin, loadvin, Mxin, Myin, Tin, isload))
                For i = 0 To footing.MyLoads.Count - 1
                    For jv = 0 To footing.MyLoads(i).MyLoads.Count - 1
                        ' Each sub-load gets its own arrays, so none of the loads added earlier
                        ' share component arrays with it.
                        loadsin = New Double(Nstages) {} : loadhin = New Double(Nstages) {} : loadvin = New Double(Nstages) {}
                        Mxin = New Double(Nstages) {} : Myin = New Double(Nstages) {} : Tin = New Double(Nstages) {}
                        loadsin(VN) = footing.MyLoads(i).MyLoads(jv).FX(VN)
                        loadhin(VN) = footing.MyLoads(i).MyLoads(jv).FY(VN)
                        loadvin(VN) = -footing.MyLoads(i).MyLoads(jv).FZ(VN)
                        Mxin(VN) = footing.MyLoads(i).MyLoads(jv).Mx(VN)
                        Myin(VN) = footing.MyLoads(i).MyLoads(jv).My(VN)
                        ' The position comes from the parent entry i, so every sub-load of one
                        ' entry lands on the same global point.
                        Dim x0y0 = footing.MyLoads(i).X, yy = footing.MyLoads(i).Y
                        footing.SetCoordinatesX1Y1toGlobal(x0y0, yy)
                        x0y0 = Math.Round(x0y0, BinaryResources.GetInt(19)) : yy = Math.Round(yy, BinaryResources.GetInt(19))
                        Call foundation.slab.AddPointLoad(New FEpointload3D(x0y0, yy, foundation.slab.CentroidZ, loadsin, loadhin, loadvin, Mxin, Myin, Tin, isload))
                    Next
                Next
        End Select
    End Sub

#Region "Importing and Generating"
    ''' <summary>
    ''' Builds the whole stage FE model from Project. The steps run in this order: reset the stage
    ''' flags, run the consistency check, set the box bounds, then build the soil and water surfaces
    ''' per stage. After that come the soil loads, strata and soil zones, then piles and structures.
    ''' Later steps read fields set by earlier ones, such as the box bounds used by the surfaces and
    ''' _isTransient used by the water surfaces. Diafragma starts at -1 and is handed to most of the
    ''' structure imports.
    ''' </summary>
    Public Sub ImportModelinSystematicFEM(Optional ByVal NoRefModel As Boolean = False,
                                          Optional ByVal NoRefStrata As Boolean = False)
        ' Nstages is the highest stage index, so every loop below runs over Nstages + 1 stages.
        Nstages = Project.MaxNumberOfStages
        ReDim IsCalculated(Project.MaxNumberOfStages)
        For i = 0 To Project.MaxNumberOfStages
            IsCalculated(i) = False
        Next
        Project.PerformStageConsistencyCheck3DFEM(NoRefModel, NoRefStrata) 'Perform consistency check on all elements of stage 3DfEM model

        ' One Displacements slot is created per stage, indexed 0..Nstages, and the earlier
        ' contents are discarded by ReDim.
        ReDim Displacements(Nstages)
        ' This must run before addStageSurface, because the surface builders read XMin, Width,
        ' XMax, YMax and ZLevel set here.
        addBoxDimensions(Project.ModelProperties.Xmin, Project.ModelProperties.Ymin, Project.ModelProperties.Zmin, Project.ModelProperties.Xmax, Project.ModelProperties.Ymax)
        ' Surfaces is not cleared here, so each call appends one surface per stage to whatever the
        ' list already holds.
        For sCurrentStage = 0 To Project.MaxNumberOfStages
            'Import Stage Surface
            Surfaces.Add(addStageSurface(sCurrentStage))
        Next
        ' The value is taken from the first wall of the first design section, so both lists must
        ' be non-empty.
        BaseScale = Project.DesignSections(0).Walls(0).GroundWater.Height * Project.GeneralInfo.v
        ' This can set _isTransient to True, which skips the stage water surfaces. The method
        ' never sets it back to False.
        CheckIfDryAnalysis()
        If _isTransient = False Then
            For sCurrentStage = 0 To Project.MaxNumberOfStages
                'Import Stage Water Surface
                WaterSurfaces.Add(addStageWaterSurface(sCurrentStage))
            Next
        End If

        '2.1 import landload
        Import3DsoilLoad(Nstages)
        '2.3 import soil zones

        If Project.SoilStratigraphy.StratigraphyType = 0 Or Project.Borings.Count = BinaryResources.GetInt(3) Then
            ' Stratigraphy type 0, or a boring count equal to the resource value, builds flat
            ' layers from the selected boring. Type 1 copies the multi-boring volumes instead.
            Call InputHorizontalLayers(Project.Borings(Project.SoilStratigraphy.BoringIndex))
        ElseIf Project.SoilStratigraphy.StratigraphyType = BinaryResources.GetInt(3) Then
            Call InputHorizontalLayers(Project.Borings(Project.SoilStratigraphy.BoringIndex))
        ElseIf Project.SoilStratigraphy.StratigraphyType = 1 Then
            Call InputMultiBoringLayers()
        End If
        ' The full import reads its pads from CountryLookup.Project3D, while the update path reads
        ' Project.Pads.
        ImportSoilZones3D(CountryLookup.Project3D.Pads, Nstages)
        '2.4.2 import walls
        Dim Diafragma As Integer = -1
        ' Piles are emptied before the walls are imported and are then refilled from
        ' GenerateFromProject3D.
        Project.Piles.Clear()
        ' oldSM is reset to defaults once and then shared by the wall and slab imports.
        Dim oldSM As New SoilCodeDefaults.SoilCodeSet : SoilCodeDefaults.Reset_SoilCode(oldSM)
        Call ImportExcavationWalls(oldSM, Diafragma)
        Project.Piles.AddRange(CapacityModule.CapacityResultBuilder.GenerateFromProject3D(CountryLookup.Project3D, True))
        ImportWalers()
        '2.5 import slabs
        Call ImportSlabs(Nstages, Diafragma, oldSM)
        ImportBasementWalls(Diafragma)
        ImportStruts()
        ImportAnchors()
        ImportBuildingsDK(Diafragma)
        ImportExtrudedStructuresDK(Diafragma)
        ImportFootings3D(CountryLookup.Project3D.Footings, "", Diafragma) '2.5 import elements
        ImportTrains()
        ImportTunnels3D(Nstages, Diafragma)
        ImportSupportElementGroups(Diafragma)
        ' Import3DsoilLoad already ran this once. It runs again here after all structures have
        ' been added.
        calculateMaxLoadScale()
    End Sub
    ''' <summary>
    ''' Rebuilds the model like ImportModelinSystematicFEM, but reuses the caller's soil and water
    ''' surfaces when their count still equals the stage count. For example, MaxNumberOfStages = 4
    ''' with five previous surfaces keeps them; any other count regenerates them. This path also
    ''' calls ImportBuildings and imports struts before slabs.
    ''' </summary>
    Public Sub ImportModelinSystematicFEM_update(ByRef prevSurfaces As List(Of FEsurface3D), ByRef prevWaterSurfaces As List(Of FEsurface3D))

        Nstages = Project.MaxNumberOfStages
        ReDim IsCalculated(Project.MaxNumberOfStages)
        For i = 0 To Project.MaxNumberOfStages
            IsCalculated(i) = False
        Next
        Project.PerformStageConsistencyCheck3DFEM(False, False) 'Perform consistency check on all elements of stage 3DfEM model

        ReDim Displacements(Nstages)
        addBoxDimensions(Project.ModelProperties.Xmin, Project.ModelProperties.Ymin, Project.ModelProperties.Zmin, Project.ModelProperties.Xmax, Project.ModelProperties.Ymax)
        ' Count - 1 equal to the highest stage index means there is exactly one surface per stage.
        If prevSurfaces.Count - 1 = Project.MaxNumberOfStages Then
            ' A List is a reference type, so Surfaces becomes the very list the caller passed in,
            ' and later changes show through both.
            Surfaces = prevSurfaces 'If the number of stage surfaces have not changed, there is no need to delete them...
        Else
            ' New surfaces are appended to the current Surfaces list, which is not cleared first.
            For sCurrentStage = 0 To Project.MaxNumberOfStages
                'Import Stage Surface
                Surfaces.Add(addStageSurface(sCurrentStage))
            Next
        End If
        BaseScale = Project.DesignSections(0).Walls(0).GroundWater.Height * Project.GeneralInfo.v
        CheckIfDryAnalysis()
        If _isTransient = False Then
            If prevWaterSurfaces.Count - 1 = Project.MaxNumberOfStages Then
                WaterSurfaces = prevWaterSurfaces 'If the number of stage surfaces have not changed, there is no need to delete them...
            Else
                For sCurrentStage = 0 To Project.MaxNumberOfStages
                    'Import Stage Surface
                    WaterSurfaces.Add(addStageWaterSurface(sCurrentStage))
                Next
            End If
        End If

        '2.1 import landload
        Import3DsoilLoad(Nstages)
        '2.3 import soil zones
        If Project.SoilStratigraphy.StratigraphyType = 0 Or Project.Borings.Count = BinaryResources.GetInt(3) Then
            Call InputHorizontalLayers(Project.Borings(Project.SoilStratigraphy.BoringIndex))
        ElseIf Project.SoilStratigraphy.StratigraphyType = BinaryResources.GetInt(3) Then
            Call InputHorizontalLayers(Project.Borings(Project.SoilStratigraphy.BoringIndex))
        ElseIf Project.SoilStratigraphy.StratigraphyType = 1 Then
            Call InputMultiBoringLayers()
        End If
        ' Here the pads are read from Project.Pads, unlike the full import.
        ImportSoilZones3D(Project.Pads, Nstages)
        '2.4.2 import walls
        Project.Piles.Clear()
        Dim Diafragma As Integer = -1
        Dim oldSM As New SoilCodeDefaults.SoilCodeSet : SoilCodeDefaults.Reset_SoilCode(oldSM)
        Call ImportExcavationWalls(oldSM, Diafragma)
        Project.Piles.AddRange(CapacityModule.CapacityResultBuilder.GenerateFromProject3D(CountryLookup.Project3D, True))
        ImportWalers()
        ImportStruts()
        '2.5 import slabs
        Call ImportSlabs(Nstages, Diafragma, oldSM)
        ImportAnchors()
        ' ImportBuildings is called only in this update path.
        ImportBuildings()
        ImportBuildingsDK(Diafragma)
        ImportExtrudedStructuresDK(Diafragma)
        ImportFootings3D(CountryLookup.Project3D.Footings, "", Diafragma) '2.5 import elements
        ImportTrains()
        ImportTunnels3D(Nstages, Diafragma)
        ImportSupportElementGroups(Diafragma)
        calculateMaxLoadScale()
    End Sub

    ''' <summary>
    ''' Stores the model box bounds in fields. The second argument goes into Width, and the surface
    ''' and volume builders pass Width together with YMax as the box's y range.
    ''' </summary>
    Public Sub addBoxDimensions(ByRef xo As Double, ByRef yo As Double, ByRef zo As Double, ByRef At As Double, ByRef Bt As Double)
        XMin = xo
        Width = yo
        ZLevel = zo
        XMax = At
        YMax = Bt
    End Sub
#End Region

#Region "Excavation Surfaces and Generation"
    ''' <summary>
    ''' The base surface is laid first, then the active excavations and backfills are added, and
    ''' only then is the location mesh generated.
    ''' </summary>
    Public Function addStageSurface(ByRef StageNo As Integer) As FEsurface3D
        Dim fas As New FEsurface3D()
        DefineStageBaseSurface(StageNo, fas)
        DefineStageExcavationsBackfills(StageNo, fas)
        fas.generateLocationMesh()
        addStageSurface = fas
    End Function
#Region "Bottom"
    ''' <summary>
    ''' Uses the first TopoSurface of Type 0; if there is none, sur is left unchanged. A
    ''' stage-specific topography is used when one exists, but it adds a surface only if it has
    ''' points. Otherwise the global TopoPoints are used, and if there are none, a flat surface at
    ''' the stage's Zuser level.
    ''' </summary>
    Public Sub DefineStageBaseSurface(ByRef StageNo As Integer, ByRef sur As FEsurface3D)
        Dim ba As SurfaceModel.Surface3D = Nothing
        For i = 0 To Project.TopoSurfaces.Count - 1
            If Project.TopoSurfaces(i).Type = 0 Then
                ba = Project.TopoSurfaces(i)
                Exit For
            End If
        Next
        If ba IsNot Nothing Then
            Dim iko As SurfaceModel.StageTopo2 = ba.ReturnStageTopoForStage(StageNo)
            If iko IsNot Nothing Then
                If iko.HasPoints = True Then
                    ' Only the topo points inside the model box are passed on.
                    Dim gpoints = iko.TopoPointsWithinBoxPerimeter(XMin, Width, XMax, YMax)
                    sur.addTopoPointsSurface(XMin, XMax, Width, YMax, ZLevel, gpoints, ba)
                End If
            Else
                If IsNothing(ba.TopoPoints) = False Then
                    If ba.TopoPoints.Points.Count > 0 Then
                        Dim gpoints = ba.TopoPointsWithinBoxPerimeter(XMin, Width, XMax, YMax)
                        sur.addTopoPointsSurface(XMin, XMax, Width, YMax, ZLevel, gpoints, ba)
                    Else
                        ' The stage index is clamped to the last Zuser entry. For example, with
                        ' Zuser bounds 0..2 and StageNo = 5, the level Zuser(2) is used.
                        Dim stageIndex = Math.Min(ba.Zuser.GetUpperBound(0), StageNo)
                        sur.addHorizontalBaseSurface(XMin, XMax, Width, YMax, ZLevel, ba.Zuser(stageIndex))
                    End If
                Else
                    Dim stageIndex = Math.Min(ba.Zuser.GetUpperBound(0), StageNo)
                    sur.addHorizontalBaseSurface(XMin, XMax, Width, YMax, ZLevel, ba.Zuser(stageIndex))
                End If
            End If
        End If
    End Sub
#End Region
#Region "Excavations"
    ''' <summary>
    ''' Collects every Type 1 TopoSurface active in this stage. The stage index is clamped to the
    ''' IsActive bound, so the last stored state carries over to later stages. Each perimeter is
    ''' built against sur before any excavation is added to sur, because the adding happens in the
    ''' second loop.
    ''' </summary>
    Public Sub DefineStageExcavationsBackfills(ByRef StageNo As Integer, ByRef sur As FEsurface3D)
        Dim Eks As New List(Of FEextrudedPerimeter3D)
        For i = 0 To Project.TopoSurfaces.Count - 1
            If Project.TopoSurfaces(i).Type = 1 Then
                Dim stageIndex = Math.Min(StageNo, Project.TopoSurfaces(i).IsActive.GetUpperBound(0))
                If Project.TopoSurfaces(i).IsActive(stageIndex) = True Then
                    Dim excavationPerimeter As New FEextrudedPerimeter3D
                    excavationPerimeter.addExcavationDKclass(Project, Project.TopoSurfaces(i), sur, stageIndex)
                    Eks.Add(excavationPerimeter)
                End If
            End If
        Next
        For i = 0 To Eks.Count - 1
            sur.addExcSurface(Eks(i))
        Next
    End Sub
    ''' <summary>
    ''' An empty or missing SecondaryPerimeters list marks the analysis with _isTransient = True.
    ''' Otherwise the first perimeter is forced to Type 0, so DefineStageBaseWaterSurface picks it
    ''' as the water base.
    ''' </summary>
    Public Sub CheckIfDryAnalysis()
        If IsNothing(Project.SecondaryPerimeters) Then
            _isTransient = True
            Exit Sub
        End If
        If Project.SecondaryPerimeters.Count = 0 Then
            _isTransient = True
            Exit Sub
        End If
        Project.SecondaryPerimeters(0).Type = 0
    End Sub
#End Region
#Region "Water Excavations"
    ''' <summary>
    ''' Mirrors addStageSurface for water: a flat base level, then the active water perimeters, then
    ''' the mesh.
    ''' </summary>
    Public Function addStageWaterSurface(ByRef StageNo As Integer) As FEsurface3D  'This Creates a horizontal polygon, which must then be clipped from excavated surfaces, and walls.
        Dim fas As New FEsurface3D()
        DefineStageBaseWaterSurface(StageNo, fas)
        DefineStageExcavationsBackfillswater(StageNo, fas)
        fas.generateLocationMesh()
        addStageWaterSurface = fas
    End Function
    ''' <summary>
    ''' Uses the first Type 0 secondary perimeter; nothing is added if none exists or its Zuser is
    ''' Nothing. If it is active in the clamped stage, that stage's level is used; otherwise
    ''' Zuser(0) is used. For example, with three Zuser entries and StageNo = 7, index 2 decides
    ''' both the active check and the level.
    ''' </summary>
    Public Sub DefineStageBaseWaterSurface(ByRef StageNo As Integer, ByRef sur As FEsurface3D)
        Dim ba As SurfaceModel.Surface3D = Nothing
        For iv1 = 0 To Project.SecondaryPerimeters.Count - 1
            If Project.SecondaryPerimeters(iv1).Type = 0 Then
                ba = Project.SecondaryPerimeters(iv1)
                Exit For
            End If
        Next
        If ba IsNot Nothing Then
            If ba.Zuser IsNot Nothing Then
                Dim stageIndex = Math.Min(StageNo, ba.Zuser.GetUpperBound(0))
                If ba.IsActive(stageIndex) = True Then
                    sur.addHorizontalBaseSurface(XMin, XMax, Width, YMax, ZLevel, ba.Zuser(stageIndex))
                Else
                    sur.addHorizontalBaseSurface(XMin, XMax, Width, YMax, ZLevel, ba.Zuser(0))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same collection as DefineStageExcavationsBackfills, but over secondary perimeters of Type 1
    ''' or of the type read from BinaryResources.
    ''' </summary>
    Public Sub DefineStageExcavationsBackfillswater(ByRef StageNo As Integer, ByRef sur As FEsurface3D)
        Dim Eks As New List(Of FEextrudedPerimeter3D)
        For i = 0 To Project.SecondaryPerimeters.Count - 1
            If Project.SecondaryPerimeters(i).Type = 1 Or Project.SecondaryPerimeters(i).Type = BinaryResources.GetInt(3) Then
                Dim stageIndex = Math.Min(StageNo, Project.SecondaryPerimeters(i).IsActive.GetUpperBound(0))
                If Project.SecondaryPerimeters(i).IsActive(stageIndex) = True Then
                    Dim excavationPerimeter As New FEextrudedPerimeter3D
                    excavationPerimeter.addExcavationDKclass(Project, Project.SecondaryPerimeters(i), sur, stageIndex)
                    Eks.Add(excavationPerimeter)
                End If
            End If
        Next
        For i = 0 To Eks.Count - 1
            sur.addExcSurface(Eks(i))
        Next
    End Sub
#End Region
#End Region

#Region "3D - Backfill/embankment generation and importing"
    ''' <summary>
    ''' Creates one box volume per boring layer, with layers numbered from 1. Layer 1 starts at
    ''' calculateTop(), and each other layer starts at its own EL. Each layer ends at the next
    ''' layer's EL, and the last one ends at ZLevel. For example, with Nlayers = 3 the boxes run
    ''' from top to EL(2), EL(2) to EL(3), and EL(3) to ZLevel.
    ''' </summary>
    Public Sub InputHorizontalLayers(ByRef Bore As BoringHelpers.Boring)
        For iv = 1 To Bore.Nlayers
            Dim ar As Double
            If iv = 1 Then
                ar = calculateTop()
            Else
                ar = Bore.EL(iv)
            End If
            Dim gpVolume As FEboxvolume3D
            If iv = Bore.Nlayers Then
                gpVolume = New FEboxvolume3D(XMin, Width, ZLevel, XMax, YMax, ar)
            Else
                gpVolume = New FEboxvolume3D(XMin, Width, Bore.EL(iv + 1), XMax, YMax, ar)
            End If
            ' matid is zero-based, so SoilTypeIndex 1 maps to material 0.
            gpVolume.matid = Bore.Layers(iv).SoilTypeIndex - 1
            gpVolume.EarthPressureCoefficient = Bore.Layers(iv).Ko
            Volumes.Add(gpVolume)
        Next
    End Sub
    ''' <summary>
    ''' The GEOmodel volume objects themselves are appended to Volumes, not new ones.
    ''' </summary>
    Public Sub InputMultiBoringLayers()
        For Each ppg In Project.SoilStratigraphy.GEOmodel.Volumes
            Volumes.Add(ppg)
        Next
    End Sub

#Region "Soil Zones"
    ''' <summary>
    ''' Zones with no points, or with a point count at or below the resource value, are skipped.
    ''' Every active index i that yields a non-negative soil index builds a new extruded volume and
    ''' marks IsNewstate(i) and MatNo(i). FEMVOL is overwritten each time, so the zone keeps the
    ''' last volume built, together with all the flags collected.
    ''' </summary>
    Public Sub ImportSoilZones3D(ByRef MySoilZones As List(Of SoilModel.Boring), ByRef Nstages As Integer)
        For Each ls As SoilModel.Boring In MySoilZones
            If ls.Points Is Nothing Then : Continue For : End If
            If ls.Points.Count <= BinaryResources.GetInt(3) Then : Continue For : End If
            Dim FEMVOL As FEgenericExtrudedVolume3D = Nothing
            Dim IsNewstate(Nstages) As Boolean
            Dim MatNo(Nstages) As Integer
            For i = 0 To ls.IsActive.Count - 1
                If ls.IsActive(i) = True Then
                    Dim StageMats(Nstages) As Integer
                    Dim XX(Nstages) As Double
                    Dim Active(Nstages) As Boolean
                    Dim TotallyNew As Boolean = False
                    ' TotallyNew becomes True as soon as one lookup returns a non-negative soil
                    ' index. A negative index yields no volume for this i.
                    For j = 0 To Nstages
                        Active(j) = ls.GetActiveState(j)
                        StageMats(j) = ls.GetSoilIndexAtStage(i, XX(i))
                        If StageMats(j) >= 0 Then
                            TotallyNew = True
                        End If
                    Next
                    ' The material stored on the volume comes from a separate lookup at a location
                    ' read from BinaryResources.
                    Dim Xloc As Double = BinaryResources.GetDouble(9)
                    Dim mat = ls.GetSoilIndexAtStage(i, Xloc)
                    If TotallyNew Then
                        Dim xh, yh, zh, Vx, Vy, Vz As Double()
                        ' The coordinate and direction arrays are declared without values, passed
                        ' to SetExportCoordinates, and then handed straight to the volume
                        ' constructor.
                        ls.SetExportCoordinates(xh, yh, zh, Vx, Vy, Vz)
                        FEMVOL = New FEgenericExtrudedVolume3D(ls.TAG, xh, yh, zh, Vx, Vy, Vz, Active, True)
                        FEMVOL.matid = mat
                        IsNewstate(i) = True
                        MatNo(i) = mat
                    End If
                End If
            Next
            ' A zone with no qualifying stage adds no soil zone.
            If IsNothing(FEMVOL) = False Then
                SoilZones.Add(New FEsoilzoneVolume3D(FEMVOL.tag, FEMVOL, IsNewstate, MatNo))
            End If
        Next
    End Sub
#End Region

#End Region

#Region "3D - Load Generation and importing from Stage Model"
    ''' <summary>
    ''' Converts uniform surcharges into plane loads, then adds the linear loads and the point load
    ''' groups, and finally refreshes the maximum load scale. Each surcharge polygon takes its X and
    ''' Y lists at the single height Z(0). The name "Lala" plus the current count stays distinct per
    ''' addition, for example "Lala2" when two plane loads already exist.
    ''' </summary>
    Sub Import3DsoilLoad(ByRef Nstages As Integer) 'Import Landloads
        If IsNothing(Project.UniformSurcharges) = False Then
            For i = 0 To Project.UniformSurcharges.Count - 1
                Dim points As New List(Of FEnode3D)

                For in1 = 0 To Project.UniformSurcharges(i).X.Count - 1
                    points.Add(New FEnode3D(0, Project.UniformSurcharges(i).X(in1), Project.UniformSurcharges(i).Y(in1), Project.UniformSurcharges(i).Z(0), 0))
                Next

                ' The zero arrays are sized from this surcharge's own LoadValues, so they match
                ' its length even when it differs from Nstages.
                Dim Nstages1 As Integer = Project.UniformSurcharges(i).LoadValues.GetUpperBound(0)
                PlaneLoads.Add(New FEplaneloadSoil3D("Lala" & PlaneLoads.Count,
                                             points, New Double(Nstages1) {}, New Double(Nstages1) {}, Project.UniformSurcharges(i).LoadValues, Project.UniformSurcharges(i).IsActive, BinaryResources.GetDouble(85),
                                             Nstages))
            Next
        End If
        If IsNothing(Project.LinearLoads) = False Then
            For Each Line In Project.LinearLoads
                Import3DLinearsoilLoad(Nstages, Line)
            Next
        End If
        If IsNothing(Project.LoadGroups) = False Then
            For Each Group In Project.LoadGroups
                Import3DpointsoilLoad(Nstages, Group)
            Next
        End If
        calculateMaxLoadScale()
    End Sub
    ''' <summary>
    ''' The load magnitude fv is chosen by ForceType from BinaryResources values. VB converts a True
    ''' IsActive to -1 and a False one to 0 in arithmetic, so if fv were 2 an active stage would get
    ''' -2 and an inactive stage 0.
    ''' </summary>
    Sub Import3DLinearsoilLoad(ByRef Nstages As Integer, ByRef b As LinearLoadModule.LinearLoad)
        Dim bg(Nstages), bh(Nstages) As Double

        Dim fv As Double = BinaryResources.GetDouble(9)
        If b.ForceType = 0 Or b.ForceType = BinaryResources.GetInt(ArgSlotFifteen) Then fv = BinaryResources.GetDouble(3)
        ' Me.Nstages is the class field, while the arrays are sized by the parameter.
        ' Import3DsoilLoad passes that same field, so the two bounds agree on that path.
        For i = 0 To Me.Nstages
            bg(i) = fv * b.Stages(i).IsActive
        Next
        Dim Isload(Nstages) As Boolean
        For i = 0 To Nstages
            ' Stages not marked active keep the default False.
            If b.IsActive(i) = True Then Isload(i) = True
        Next
        Dim OK1 As Double
        ' ForceType decides which of the three component slots receives bg: 1 fills the first, the
        ' resource-defined type fills the second, and 0 fills the third. The other two slots share
        ' the zero array bh. Any other ForceType adds no load.
        If b.ForceType = 1 Then
            OK1 = BinaryResources.GetDouble(88)
            LinearLoads.Add(New FElinearloadSoil3D(b.StartX, b.StartY, b.StartZ, b.EndX, b.EndY, b.EndZ, bg, bh, bh, Isload, OK1))
        ElseIf b.ForceType = BinaryResources.GetInt(3) Then
            OK1 = BinaryResources.GetDouble(88)
            LinearLoads.Add(New FElinearloadSoil3D(b.StartX, b.StartY, b.StartZ, b.EndX, b.EndY, b.EndZ, bh, bg, bh, Isload, OK1))
        ElseIf b.ForceType = 0 Then
            OK1 = BinaryResources.GetDouble(88)
            LinearLoads.Add(New FElinearloadSoil3D(b.StartX, b.StartY, b.StartZ, b.EndX, b.EndY, b.EndZ, bh, bh, bg, Isload, OK1))
        End If
    End Sub

#End Region

End Class
