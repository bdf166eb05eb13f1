' Part of the stand-in for the companion link library (DeepExLink): see Geometry.vb.
' This file: the project, its type database and site models with their stages, supports, wales,
' footings, buildings, surfaces, borings, tunnels and result graphs. Terrain meshes and topographic
' points are the terrain-model library's own types (ObbeNiaMark2), so they are written with the project.

Namespace Global.DeepExLink

    <Serializable>
    Public Class DeepExProject
        Public Property GlobalProjectDB As New DeepExRefTypeDatabase()
        Public Property SiteModelList As New List(Of SiteModelDx)

        Public Sub New()
            SiteModelList.Add(New SiteModelDx())
        End Sub

        ''' <summary>The first site model.</summary>
        Public ReadOnly Property CurrentModel As SiteModelDx
            Get
                Return SiteModelList(0)
            End Get
        End Property

        Public Function ExportToXML(ByVal filePath As String) As Boolean
            Return Utilities.XML.ExportToXML(Me, filePath)
        End Function

        Public Shared Function ImportFromXML(ByVal filePath As String) As DeepExProject
            Dim project = Utilities.XML.ImportFromXML(Of DeepExProject)(filePath)
            ' the constructor's model stands before the read ones
            If project.SiteModelList.Count > 1 Then project.SiteModelList.RemoveAt(0)
            Return project
        End Function

        ''' <summary>Gives a read project what it needs: a site model, and the database for look-ups.</summary>
        Public Sub AuditAndFix()
            If SiteModelList.Count = 0 Then SiteModelList.Add(New SiteModelDx())
            RegenerateDictionaries()
        End Sub

        ''' <summary>Points the entities' look-ups at this project's database.</summary>
        Public Sub RegenerateDictionaries()
            DeepExEntity.dbRef = GlobalProjectDB
        End Sub
    End Class

    <Serializable>
    Public Class GlobalSettingsDx
        Public Property UnitSystem As Integer
    End Class

    <Serializable>
    Public Class ProjectExtendsDx
        Public Property ExtendsMin As New Vertex()
        Public Property ExtendsMax As New Vertex()
    End Class

    ''' <summary>The types the model's entities refer to by tag.</summary>
    <Serializable>
    Public Class DeepExRefTypeDatabase
        Public Property GlobalSettings As New GlobalSettingsDx()
        Public Property ProjectExtends As New ProjectExtendsDx()
        Public Property NodeList As New List(Of NodeDx)
        Public Property SurfaceList As New List(Of SurfaceDx)
        Public Property SurfaceSectionList As New List(Of SurfaceSectionDx)
        Public Property WallSectionList As New List(Of WallSectionDx)
        Public Property WallTemplateList As New List(Of WallTemplateDx)
        Public Property BeamSectionList As New List(Of BeamSectionDx)
        Public Property HydraulicSectionList As New List(Of HydraulicSectionDx)
        Public Property WaleSectionList As New List(Of WaleSectionDx)

        Private Shared Function ByTag(Of T As DeepExEntity)(ByVal items As List(Of T), ByVal tag As String) As T
            Return items.FirstOrDefault(Function(i) i.Tag = tag)
        End Function

        ''' <summary>Adds the item, in place of one of the same tag.</summary>
        Private Shared Sub Put(Of T As DeepExEntity)(ByVal items As List(Of T), ByVal item As T)
            Dim i = items.FindIndex(Function(x) x.Tag = item.Tag)
            If i >= 0 Then items(i) = item Else items.Add(item)
        End Sub

        Public Sub AddNode(ByVal node As NodeDx)
            NodeList.RemoveAll(Function(n) n.Tag = node.Tag)
            NodeList.Add(node)
        End Sub

        Public Function GetNodeByTag(ByVal tag As String) As NodeDx
            Return NodeList.FirstOrDefault(Function(n) n.Tag = tag)
        End Function

        Public Sub ResetNodes()
            NodeList.Clear()
        End Sub

        Public Sub AddSurface(ByVal surface As SurfaceDx)
            Put(SurfaceList, surface)
        End Sub

        Public Sub ResetSurfaces()
            SurfaceList.Clear()
            SurfaceSectionList.Clear()
        End Sub

        Public Sub AddSurfaceSection(ByVal section As SurfaceSectionDx)
            Put(SurfaceSectionList, section)
        End Sub

        Public Sub AddWallSection(ByVal section As WallSectionDx)
            Put(WallSectionList, section)
        End Sub

        Public Function GetWallSectionByTag(ByVal tag As String) As WallSectionDx
            Return ByTag(WallSectionList, tag)
        End Function

        Public Sub AddWallTemplate(ByVal template As WallTemplateDx)
            Put(WallTemplateList, template)
        End Sub

        Public Function GetWallTemplateByTag(ByVal tag As String) As WallTemplateDx
            Return ByTag(WallTemplateList, tag)
        End Function

        Public Sub ClearWallDefinitions()
            WallSectionList.Clear()
            WallTemplateList.Clear()
        End Sub

        Public Sub UpdateBeamSection(ByVal section As BeamSectionDx)
            Put(BeamSectionList, section)
        End Sub

        Public Function GetBeamSectionByTag(ByVal tag As String) As BeamSectionDx
            Return ByTag(BeamSectionList, tag)
        End Function

        Public Sub AddHydraulicSection(ByVal section As HydraulicSectionDx)
            Put(HydraulicSectionList, section)
        End Sub

        Public Function GetHydraulicSectionByTag(ByVal tag As String) As HydraulicSectionDx
            Return ByTag(HydraulicSectionList, tag)
        End Function

        Public Sub AddWaleSection(ByVal section As WaleSectionDx)
            Put(WaleSectionList, section)
        End Sub

        Public Function GetWaleSectionByTag(ByVal tag As String) As WaleSectionDx
            Return ByTag(WaleSectionList, tag)
        End Function
    End Class

    ''' <summary>An entity that stands in some stages only (by stage index).</summary>
    <Serializable>
    Public Class StagedEntityDx
        Inherits DeepExEntity
        Public Property ActiveStages As New List(Of Integer)
    End Class

    <Serializable>
    Public Class SiteModelDx
        Inherits DeepExEntity
        Public Property StagesList As New List(Of StageDx)
        Public Property WallPerimeters As New List(Of WallPerimeterDx)
        Public Property SupportsList As New List(Of SupportDx)
        Public Property WalesList As New List(Of WaleSegmentDx)
        Public Property FootingsList As New List(Of FootingsDx)
        Public Property BuildingsList As New List(Of BuildingDx)
        Public Property BearingPlatesList As New List(Of BearingPlateDX)
        Public Property PointCollections As New List(Of PointCollectionDx)
        Public Property Soils As New List(Of SoilTypeDx)
        Public Property Borings As New List(Of BoringDx)
        Public Property ResultGraphs As New List(Of GraphDx)
        Public Property TunnelNetworks As New List(Of TunnelNetworkDx)

        Public Function CreateNewStage(ByVal stageTag As String, ByVal stageName As String) As StageDx
            Dim stage As New StageDx With {.Tag = stageTag, .Name = stageName}
            StagesList.Add(stage)
            Return stage
        End Function

        Public Function GetStageByIndex(ByVal index As Integer) As StageDx
            If index < 0 OrElse index >= StagesList.Count Then Return Nothing
            Return StagesList(index)
        End Function

        Public Sub AddWallPerimeter(ByVal perimeter As WallPerimeterDx)
            WallPerimeters.Add(perimeter)
        End Sub

        Public Function GetWallPerimeter(ByVal tag As String) As WallPerimeterDx
            Return WallPerimeters.FirstOrDefault(Function(p) p.Tag = tag)
        End Function

        Public Function GetWallPerimeterByIndex(ByVal index As Integer) As WallPerimeterDx
            Return WallPerimeters(index)
        End Function

        Public Function FindSegmentByTag(ByVal tag As String) As WallSegmentDx
            Return WallPerimeters.SelectMany(Function(p) p.Segments).FirstOrDefault(Function(s) s.Tag = tag)
        End Function

        Public Sub RemoveSegmentByTag(ByVal tag As String)
            For Each p In WallPerimeters
                p.Segments.RemoveAll(Function(s) s.Tag = tag)
            Next
        End Sub

        Public Sub AddSupport(ByVal support As SupportDx)
            SupportsList.Add(support)
        End Sub

        Public Sub AddWale(ByVal wale As WaleSegmentDx)
            WalesList.Add(wale)
        End Sub

        Public Sub AddFooting(ByVal footing As FootingsDx)
            FootingsList.Add(footing)
        End Sub

        Public Sub AddBuilding(ByVal building As BuildingDx)
            BuildingsList.Add(building)
        End Sub

        Public Sub AddBearingPlate(ByVal plate As BearingPlateDX)
            BearingPlatesList.Add(plate)
        End Sub

        ''' <summary>Keeps a collection of topographic points; the last one added is the active one.</summary>
        Public Sub AddTopoPointCollection(ByVal points As List(Of ObbeNiaMark2.Entities.sTopoPoint))
            PointCollections.Add(New PointCollectionDx With {.Points = points})
        End Sub

        Public ReadOnly Property ActivePoints As PointCollectionDx
            Get
                Return PointCollections.LastOrDefault()
            End Get
        End Property

        Public Sub ResetPoints()
            PointCollections.Clear()
        End Sub

        Public Sub ClearAllSurfaces()
            For Each s In StagesList
                s.Surfaces.Clear()
                s.SurfaceSections.Clear()
            Next
        End Sub

        Public Sub ResetWallPerimeters()
            WallPerimeters.Clear()
        End Sub

        Public Sub ResetSupports()
            SupportsList.Clear()
        End Sub

        Public Sub ResetWales()
            WalesList.Clear()
        End Sub

        Public Sub ResetFootings()
            FootingsList.Clear()
        End Sub

        Public Sub ResetBuildings()
            BuildingsList.Clear()
        End Sub

        Public Sub ResetBearingPlateTypes()
            BearingPlatesList.Clear()
        End Sub

        Public Function GetBearingPlateType(ByVal tag As String) As BearingPlateDX
            Return BearingPlatesList.FirstOrDefault(Function(p) p.Tag = tag)
        End Function

        Public Sub AddSoil(ByVal soil As SoilTypeDx)
            Soils.Add(soil)
        End Sub

        Public Sub AddBoring(ByVal boring As BoringDx)
            Borings.Add(boring)
        End Sub

        ''' <summary>Clears the borings and the soils they refer to.</summary>
        Public Sub ResetBorings()
            Borings.Clear()
            Soils.Clear()
        End Sub

        Public Sub AddResultsGraph(ByVal graph As GraphDx)
            ResultGraphs.Add(graph)
        End Sub

        Public Sub ResetResultGraphs()
            ResultGraphs.Clear()
        End Sub

        Public Sub AddTunnelNetwork(ByVal network As TunnelNetworkDx)
            TunnelNetworks.Add(network)
        End Sub

        Public Sub ResetTunnels()
            TunnelNetworks.Clear()
        End Sub

        Public Function GetWaleSegmentByTag(ByVal tag As String) As WaleSegmentDx
            Return WalesList.FirstOrDefault(Function(w) w.Tag = tag)
        End Function

        Public Function GetWaleConnectedAtStart(ByVal wale As WaleSegmentDx) As WaleSegmentDx
            Return GetWaleSegmentByTag(wale.ConnectionTagStart)
        End Function

        Public Function GetWaleConnectedAtEnd(ByVal wale As WaleSegmentDx) As WaleSegmentDx
            Return GetWaleSegmentByTag(wale.ConnectionTagEnd)
        End Function

        ''' <summary>The turn in plan from the wale at the start to this one, in degrees within (-180, 180]; 0 without one.</summary>
        Public Function GetWaleAngleFromPreviousNormalized(ByVal wale As WaleSegmentDx) As Double
            Dim previous = GetWaleConnectedAtStart(wale)
            If previous Is Nothing Then Return 0
            Return Normalized(wale.Transform.Rotation.z - previous.Transform.Rotation.z)
        End Function

        ''' <summary>The turn in plan from this wale to the one at its end, in degrees within (-180, 180]; 0 without one.</summary>
        Public Function GetWaleAngleToNextNormalized(ByVal wale As WaleSegmentDx) As Double
            Dim nextWale = GetWaleConnectedAtEnd(wale)
            If nextWale Is Nothing Then Return 0
            Return Normalized(nextWale.Transform.Rotation.z - wale.Transform.Rotation.z)
        End Function

        Private Shared Function Normalized(ByVal angleDeg As Double) As Double
            Dim a = angleDeg Mod 360.0
            If a > 180.0 Then a -= 360.0
            If a <= -180.0 Then a += 360.0
            Return a
        End Function

        Public Sub SetSupportActiveStagesByIndex(ByVal support As SupportDx, ByVal stages As List(Of Integer))
            support.ActiveStages = stages
        End Sub

        Public Sub SetWaleActiveStagesByIndex(ByVal wale As WaleSegmentDx, ByVal stages As List(Of Integer))
            wale.ActiveStages = stages
        End Sub

        Public Sub SetFootingActiveStagesByIndex(ByVal footing As FootingsDx, ByVal stages As List(Of Integer))
            footing.ActiveStages = stages
        End Sub

        Public Sub SetBuildingActiveStagesByIndex(ByVal building As BuildingDx, ByVal stages As List(Of Integer))
            building.ActiveStages = stages
        End Sub
    End Class

    ''' <summary>A collection of topographic points.</summary>
    <Serializable>
    Public Class PointCollectionDx
        Public Property Points As New List(Of ObbeNiaMark2.Entities.sTopoPoint)
    End Class

    <Serializable>
    Public Class StageDx
        Inherits DeepExEntity
        Public Property Surfaces As New List(Of SurfaceDx)
        Public Property SurfaceSections As New List(Of SurfaceSectionDx)

        Public Sub AddSurface(ByVal surface As SurfaceDx)
            Surfaces.Add(surface)
        End Sub

        Public Sub AddSurfaceSection(ByVal section As SurfaceSectionDx)
            SurfaceSections.Add(section)
        End Sub
    End Class

    <Serializable>
    Public Class SurfaceDx
        Inherits DeepExEntity
        Public Property SurfaceCategory As Integer
        Public Property Terrain As ObbeNiaMark2.Dtm.sDtmLite
    End Class

    <Serializable>
    Public Class SurfaceSectionDx
        Inherits DeepExEntity
        Public Property WallDepthLeft As Double
        Public Property WallDepthRight As Double
        Public Property SectionItems As New List(Of SurfaceSectionItemDx)

        ''' <summary>A ground line of the section, capped at its ends or not.</summary>
        <Serializable>
        Public Class SurfaceSectionItemDx
            Public Property SurfaceCategory As Integer
            Public Property Positioning As Integer
            Public Property CapStart As Boolean
            Public Property CapEnd As Boolean
            Public Property SurfaceLine As New Polyline3D()
        End Class
    End Class

    ''' <summary>A strut, anchor or other support, from its start node along its azimuth.</summary>
    <Serializable>
    Public Class SupportDx
        Inherits StagedEntityDx

        Public Enum SupportType
            Beam
            SegmentToSegment
        End Enum

        Public Property Type As Integer
        Public Property Dimension As New Vertex()
        Public Property Components As New ComponentListDx()
        Public Property BeamSectionTag As String = ""
        Public Property ConnectionTagStart As String = ""
        Public Property ConnectionTagEnd As String = ""
        Public Property ConnectionTypeStart As Integer
        Public Property ConnectionTypeEnd As Integer
        Public Property PlateTypeStartTag As String = ""
        Public Property PlateTypeEndTag As String = ""
        Public Property AngleStartHor As Double
        Public Property AngleEndHor As Double
        Public Property Lfix As Double
        Public Property isFlat As Boolean
        Public Property isHydraulic As Boolean

        Public Sub SetupSupportByNodesAndAzimuth(ByVal start As Vertex, ByVal azimuthDeg As Double, ByVal length As Double, ByVal b As Double, ByVal h As Double)
            Transform.Position = start.Clone()
            Transform.Rotation.z = azimuthDeg
            Dimension = New Vertex(length, b, h)
        End Sub

        Public Function GetEndPoint() As Vertex
            Return Transform.ToWorld(New Vertex(Dimension.x, 0, 0))
        End Function

        Public Function getLfix() As Double
            Return Lfix
        End Function
    End Class

    <Serializable>
    Public Class WaleSegmentDx
        Inherits StagedEntityDx

        Public Enum WaleType
            HorizontalLineBrace
        End Enum

        Public Property Type As Integer
        Public Property Dimension As New Vertex()
        Public Property Components As New ComponentListDx()
        Public Property WaleSectionTag As String = ""
        Public Property ConnectionTagStart As String = ""
        Public Property ConnectionTagEnd As String = ""
        Public Property ConnectionTagWall As String = ""
        Public Property ConnectionTypeStart As Integer
        Public Property ConnectionTypeEnd As Integer
        Public Property OffsetStart As Double
        Public Property OffsetEnd As Double
        Public Property AngleStartHor As Double
        Public Property AngleEndHor As Double
        Public Property isRotated As Boolean

        ''' <summary>The width across the wale measured along a line turned by the angle (degrees) from its normal.</summary>
        Public Function GetAngledWidth(ByVal angleDeg As Double) As Double
            Dim c = Math.Abs(Math.Cos(angleDeg * Math.PI / 180.0))
            Return If(c < 0.000001, Dimension.y, Dimension.y / c)
        End Function

        ''' <summary>How much longer the far face is than the axis where the start is cut at AngleStartHor.</summary>
        Public Function GetExtraLengthStart() As Double
            Return Dimension.y * Math.Abs(Math.Tan(AngleStartHor * Math.PI / 180.0))
        End Function

        Public Function GetExtraLengthEnd() As Double
            Return Dimension.y * Math.Abs(Math.Tan(AngleEndHor * Math.PI / 180.0))
        End Function

        Public Sub SetupByNodesAndAzimuth(ByVal start As Vertex, ByVal azimuthDeg As Double, ByVal length As Double, ByVal b As Double, ByVal h As Double)
            Transform.Position = start.Clone()
            Transform.Rotation.z = azimuthDeg
            Dimension = New Vertex(length, b, h)
        End Sub
    End Class

    <Serializable>
    Public Class WaleSectionDx
        Inherits DeepExEntity

        Public Enum waletype
            BeamSection
            OneDistance
            HydraulicSection
        End Enum
        Public Property Type As Integer
        Public Property BeamCount As Integer
        Public Property Clearance As Double
        Public Property BeamSectionTag As String = ""
        Public Property ConcreteSectionTag As String = ""
        Public Property TransverseAngle As Double
        Public Property VerticalRotation As Double
        Public Property isCapBeam As Boolean
        Public Property useMultipleBeams As Boolean
        Public Property Components As New ComponentListDx()
    End Class

    <Serializable>
    Public Class SlabTypeDx
        Inherits FlexibleComponentDx
        Public Property Type As Integer
        Public Property Dimension As New Vertex()
        Public Property CustomGeneratorLine As Polyline3D
    End Class

    <Serializable>
    Public Class FootingsDx
        Inherits StagedEntityDx
        Public Property FootingSlab As New SlabTypeDx()
        Public Property Columns As New List(Of WallItemDx)
        Public Property AxialLoad As New List(Of Double)
    End Class

    <Serializable>
    Public Class BuildingDx
        Inherits StagedEntityDx
        Public Property BuildingType As Integer
        Public Property Dimension As New Vertex()
        Public Property Perimeters As New List(Of Polyline3D)

        Public Sub AddPerimeterByVertexList(ByVal points As List(Of Vertex))
            Dim line As New Polyline3D()
            line.AddVertexList(points)
            Perimeters.Add(line)
        End Sub
    End Class

    <Serializable>
    Public Class SoilTypeDx
        Inherits DeepExEntity
        Public Property Type As Integer
        Public Property Color As String = ""
    End Class

    <Serializable>
    Public Class SptPointDx
        Public Property Z As Double
        Public Property SptN As Integer
        Public Property Spt1 As Double
        Public Property Spt2 As Double
        Public Property Spt3 As Double
        Public Property RQD As Double
    End Class

    <Serializable>
    Public Class SptRecordDx
        Inherits DeepExEntity
        Public Property OperatorName As String = ""
        Public Property CompanyName As String = ""
        Public Property TopElevation As Double
        Public Property WaterElevation As Double
        Public Property Efficiency As Double
        Public Property SptData As New List(Of SptPointDx)
    End Class

    <Serializable>
    Public Class BoringDx
        Inherits DeepExEntity
        Public Property Layers As New List(Of BoringLayerItemDx)
        Public Property Spt As SptRecordDx

        ''' <summary>A layer: its soil and where it starts.</summary>
        <Serializable>
        Public Class BoringLayerItemDx
            Public Property SoilTag As String = ""
            Public Property Distance As Double
        End Class
    End Class

    <Serializable>
    Public Class TunnelNodeDx
        Public Property Position As New Vertex()
        Public Property extractedSectionList As New List(Of TunnelExtractedSection)
    End Class

    ''' <summary>A tunnel section cut at a node: its outline and the openings in it.</summary>
    <Serializable>
    Public Class TunnelExtractedSection
        Public Property OuterPerimeter As New Polyline3D()
        Public Property InnerPerimeters As New List(Of Polyline3D)
    End Class

    <Serializable>
    Public Class TunnelLineDx
        Inherits DeepExEntity
        Public Property tunnelNodes As New List(Of TunnelNodeDx)
    End Class

    <Serializable>
    Public Class TunnelNetworkDx
        Inherits DeepExEntity
        Public Property TunnelLines As New List(Of TunnelLineDx)

        ''' <summary>Places the network at its first node.</summary>
        Public Sub SetPositionReference()
            Dim first = TunnelLines.SelectMany(Function(l) l.tunnelNodes).FirstOrDefault()
            If first IsNot Nothing Then Transform.Position = first.Position.Clone()
        End Sub
    End Class

    ''' <summary>A results graph of an entity at a stage.</summary>
    <Serializable>
    Public Class GraphDx
        Inherits DeepExEntity

        Public Class GraphAxisDefinitions
            Public Enum WalesResults
                L
                DY
                M
                Mcap
                P
                QL
                StrChk
                StrChkM
                StrChkV
                V
                Vcap
                W
            End Enum
        End Class

        Public Property ParentTag As String = ""
        Public Property StageIndex As Integer
        Public Property MainAxisIndex As Integer
        Public Property Axes As New List(Of GraphAxisDx)

        Public Function GetHorizontalAxis() As GraphAxisDx
            If MainAxisIndex < 0 OrElse MainAxisIndex >= Axes.Count Then Return Nothing
            Return Axes(MainAxisIndex)
        End Function
    End Class

    ''' <summary>
    ''' One axis of values. With hasBeforeAfterValues each point has a value just before it and one
    ''' just after it (e.g. a shear jump at a support): GetValue(i) and GetAfterValue(i).
    ''' </summary>
    <Serializable>
    Public Class GraphAxisDx
        Inherits DeepExEntity
        Public Property UnitName As String = ""
        Public Property Direction As Integer
        Public Property Style As Integer
        Public Property GraphType As Integer
        Public Property hasUniqueValues As Boolean
        Public Property hasBeforeAfterValues As Boolean
        Public Property Values As New List(Of Double)
        Public Property AfterValues As New List(Of Double)

        Public Sub SetValues(ByVal newValues As IEnumerable(Of Double), Optional ByVal afterValues As IEnumerable(Of Double) = Nothing)
            Values = newValues.ToList()
            Me.AfterValues = If(afterValues Is Nothing, New List(Of Double), afterValues.ToList())
        End Sub

        Public Function GetValue(ByVal i As Integer) As Double
            Return Values(i)
        End Function

        Public Function GetAfterValue(ByVal i As Integer) As Double
            Return If(i < AfterValues.Count, AfterValues(i), Values(i))
        End Function
    End Class

End Namespace
