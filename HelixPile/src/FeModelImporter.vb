Partial Friend Class FeModelImporter
    Public IgnoreSoil As Boolean = BinaryResources.GetInt(1) <> 0
#Region "Creator"

    Public DSindex As String
    Public IsEnabled As Boolean = BinaryResources.GetInt(1) <> 0
    Public ModelProperties As FEM3D_Model_properties = New FEM3D_Model_properties()
    Public StageProperties() As FEM3D_Stage_properties 'stage properties vector
    Public XMin As Double
    Public Width As Double
    Public ZLevel As Double
    Public XMax As Double
    Public Length As Double
    Public Nstages As Integer
    Private MeshTolerance As Double = BinaryResources.GetDouble(426)
    Private Mesh As HelixPile.Gmsh3D 'meshing object
    Public CurrentStage2 As Integer = BinaryResources.GetInt(0)
    Public FiberSections As System.Collections.Generic.List(Of FEfibersection) = New System.Collections.Generic.List(Of FEfibersection)()
    Public UniaxialMaterials As System.Collections.Generic.List(Of FEuniaxialmaterial) = New System.Collections.Generic.List(Of FEuniaxialmaterial)()
    Public Surfaces As System.Collections.Generic.List(Of FEsurface3D) = New System.Collections.Generic.List(Of FEsurface3D)()
    Public Volumes As System.Collections.Generic.List(Of FEvolume3D) = New System.Collections.Generic.List(Of FEvolume3D)()
    Public ExcavationVolumes As System.Collections.Generic.List(Of FEexcavationVolume3D) = New System.Collections.Generic.List(Of FEexcavationVolume3D)()
    Public WaterSurfaces As System.Collections.Generic.List(Of FEsurface3D) = New System.Collections.Generic.List(Of FEsurface3D)()
    Public _isTransient As Boolean = BinaryResources.GetInt(1) <> 0
    Public BaseScale As Double
    Public OffsetX As Double
    Public OffsetY As Double

#End Region
#Region "Boundary Conditions"
    'Surface Loads
    Public PointLoads As System.Collections.Generic.List(Of FEpointloadSoil3D) = New System.Collections.Generic.List(Of FEpointloadSoil3D)()
    Public LinearLoads As System.Collections.Generic.List(Of FElinearloadSoil3D) = New System.Collections.Generic.List(Of FElinearloadSoil3D)()
    Public PlaneLoads As System.Collections.Generic.List(Of FEplaneloadSoil3D) = New System.Collections.Generic.List(Of FEplaneloadSoil3D)()

    Public AreaLoads As System.Collections.Generic.List(Of FEplaneloadSoil3D) = New System.Collections.Generic.List(Of FEplaneloadSoil3D)()
    Public PlaneContractionSoils As System.Collections.Generic.List(Of FEplaneContractionSoil3D) = New System.Collections.Generic.List(Of FEplaneContractionSoil3D)()
    Public InterfaceGroups As System.Collections.Generic.List(Of InterfaceGroupFE3D) = New System.Collections.Generic.List(Of InterfaceGroupFE3D)()
#End Region
#Region "Structural elements"
    Public Slabs As System.Collections.Generic.List(Of FEslab3D) = New System.Collections.Generic.List(Of FEslab3D)()
    Public CutView As CutVisualization
    Public ExtrudedVolumes As System.Collections.Generic.List(Of FEgenericExtrudedVolume3D) = New System.Collections.Generic.List(Of FEgenericExtrudedVolume3D)()

    Public walls As System.Collections.Generic.List(Of FEslab3D) = New System.Collections.Generic.List(Of FEslab3D)()
    Private GenericBeams As System.Collections.Generic.List(Of FEgenericBeam3D) = New System.Collections.Generic.List(Of FEgenericBeam3D)()
    Private SecondaryBeams As System.Collections.Generic.List(Of FEgenericBeam3D) = New System.Collections.Generic.List(Of FEgenericBeam3D)()
    Private StrutBeams As System.Collections.Generic.List(Of FEgenericBeam3D) = New System.Collections.Generic.List(Of FEgenericBeam3D)()
    Private Tiebacks As List(Of FEtieback3D) = New List(Of FEtieback3D)()
    Private Anchors As List(Of FEanchor3D) = New List(Of FEanchor3D)()
    Private Slabs2 As List(Of FEslab3D) = New List(Of FEslab3D)()

    Public Foundations As List(Of FEfoundation3D) = New List(Of FEfoundation3D)()
    Public Piles As List(Of FEpile3D) = New List(Of FEpile3D)()
    Public Slabs3 As List(Of FEslab3D) = New List(Of FEslab3D)()
    Dim SecondaryTiebacks As List(Of FEtieback3D) = New List(Of FEtieback3D)()
    Dim RingCentroidsX As List(Of Double) = New List(Of Double)()
    Dim RingCentroidsY As List(Of Double) = New List(Of Double)()
    Dim Offsets As List(Of Double) = New List(Of Double)()
    Dim TrainTracks As List(Of FEtrack3D) = New List(Of FEtrack3D)()
    Public Buildings As List(Of FEbuilding3D) = New List(Of FEbuilding3D)()
    Public PileGroups As List(Of FEpilegroup3D) = New List(Of FEpilegroup3D)()
    Public SoilZones As List(Of FEsoilzoneVolume3D) = New List(Of FEsoilzoneVolume3D)()

    Public Nodes As System.Collections.Generic.List(Of FEnode3D) = New System.Collections.Generic.List(Of FEnode3D)
    Public Nodes2 As System.Collections.Generic.List(Of FEnode3D) = New System.Collections.Generic.List(Of FEnode3D)
    Public ElementCount As Integer
    Public TetraElements As System.Collections.Generic.List(Of FEquadTetrahedral3D) = New List(Of FEquadTetrahedral3D)
    Public IsCalculated() As Boolean


#End Region
#Region "3D changes"

    Dim GraphicsObjects As System.Collections.Generic.List(Of GraphicsObjectInt) = New List(Of GraphicsObjectInt)
    Dim ActiveFlags As System.Collections.Generic.List(Of Boolean) = New List(Of Boolean)
    Public ShowPlaneSection As Boolean = BinaryResources.GetInt(1) <> 0
    Public PlaneSection As PlaneSectionGraphics = New PlaneSectionGraphics(BinaryResources.GetInt(3), BinaryResources.GetDouble(8))
    Public ShowLineSection As Boolean = BinaryResources.GetInt(1) <> 0
    Public LineGraphics As LineSectionGraphics
    Private GraphicsObjects2 As List(Of GraphicsObjectInt) = New List(Of GraphicsObjectInt)()
    Private SoilResults As soilMediumResults3D = New soilMediumResults3D()
    Public GlobalMaxima As SoilLimits.SoilBounds = New SoilLimits.SoilBounds()
    Public BeamResults As EulerBeamResults3D = New EulerBeamResults3D()
    Public ShellResults As shellResultsCoordinator = New shellResultsCoordinator()
    Public Displacements() As Double
    Public DisplacementScale As Double = BinaryResources.GetDouble(8)
    Public ResultsReady As Boolean = BinaryResources.GetInt(1) <> 0
    Public Shared ActiveBeamStage As Integer = -1
    Public Shared NoPileIndex As Integer = -1
    Public Const ColumnNode As Integer = 0
    Public Const ColumnBeam As Integer = 1
    Public Const ColumnPlate As Integer = 2
    Public Const ColumnSoil As Integer = 3
    Public Const ArgSlotFour As Integer = 4
    Public Const ColumnAnchor As Integer = 5
    Public Const ColumnTieback As Integer = 6
    Public Const ColumnSlab As Integer = 7
    Public Const ColumnVolume As Integer = 8
    Public CurrentStage As Integer = BinaryResources.GetInt(1)
    Public Const ViewNone As Integer = 0
    Public Const FirstIndex As Integer = 1
    Public Const PlaneSoilLoadTypeCode As Integer = 2
#End Region


    ''' <summary>
    ''' Builds an empty importer that knows only its stage count. It stores the pending value, sizes
    ''' StageProperties and IsCalculated from stageCount, and gives every stage in the loop range
    ''' its own new FEM3D_Stage_properties and the same starting flag. No project is attached, and
    ''' no import or preprocessing runs. Both arguments are ByRef but are only read.
    ''' </summary>
    Public Sub New(ByRef initialValue As Double, ByRef stageCount As Integer)
        Me._pendingValue = initialValue
        Me.Nstages = stageCount
        ' The upper bound of this array and the loop range below are both derived from Nstages
        ' through resource offsets. A change to one without the other can leave slots set to
        ' Nothing or make the loop index past the end.
        ReDim StageProperties(Me.Nstages + BinaryResources.GetInt(0) - 1)
        For stage As Integer = BinaryResources.GetInt(1) To Me.Nstages Step BinaryResources.GetInt(0)
            StageProperties(stage) = New FEM3D_Stage_properties()
        Next

        ReDim IsCalculated(Me.Nstages + BinaryResources.GetInt(0) - 1)
        For stage As Integer = BinaryResources.GetInt(1) To Nstages Step BinaryResources.GetInt(0)
            IsCalculated(stage) = BinaryResources.GetInt(1) <> 0
        Next
    End Sub

    ''' <summary>
    ''' Full import path. It stores the project and derives the pending value from the groundwater
    ''' height of the first design section's first wall, scaled by GeneralInfo.v. It then snaps
    ''' near-coincident nodes, imports the model, and preprocesses each stage. CorrectIllMesh edits
    ''' Project.Nodes in place before the import runs. Preprocessing comes last and loops over
    ''' Nstages as it stands after the import.
    ''' </summary>
    Public Sub New(ByRef model As CountryLookup.ProjectModel, Optional firstFlag As Boolean = False, Optional secondFlag As Boolean = False)
        Me.Project = model
        Me._pendingValue = Me.Project.DesignSections(BinaryResources.GetInt(1)).Walls(BinaryResources.GetInt(1)).GroundWater.Height * Me.Project.GeneralInfo.v
        CorrectIllMesh()
        ImportModelinSystematicFEM(firstFlag, secondFlag)
        For stage As Integer = BinaryResources.GetInt(1) To Nstages Step BinaryResources.GetInt(0)
            update3DFEMpreprocessing(stage)
        Next
    End Sub

    ''' <summary>
    ''' Compares every ordered pair of project nodes by plan distance. When a distance falls
    ''' strictly between two resource bounds, the first node of the pair is moved onto the second.
    ''' The work is quadratic: 100 nodes give 100 x 99 = 9,900 distance checks. Pairs are visited in
    ''' both orders and nodes move in place, so a node moved earlier is compared again using its new
    ''' coordinates.
    ''' </summary>
    Public Sub CorrectIllMesh()
        ' askUser decides whether a near pair raises a message box. It is reassigned after the
        ' first prompt, so whether later pairs prompt depends on that resource value.
        Dim askUser As Boolean = (BinaryResources.GetInt(0) And &HFF) <> 0
        For first As Integer = BinaryResources.GetInt(1) To Me.Project.Nodes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            For second As Integer = BinaryResources.GetInt(1) To Me.Project.Nodes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If first <> second Then
                    ' Only X and Y enter the distance, so two nodes stacked at different
                    ' elevations count as near each other.
                    Dim distance As Double = Math.Sqrt(Math.Pow(Me.Project.Nodes(first).X - Me.Project.Nodes(second).X, BinaryResources.GetDouble(11)) + Math.Pow(Me.Project.Nodes(first).Y - Me.Project.Nodes(second).Y, BinaryResources.GetDouble(11)))
                    If distance > BinaryResources.GetDouble(8) And distance < BinaryResources.GetDouble(ArgSlotSixteen) Then
                        If askUser Then
                            ' A matching result code from the message box ends the whole
                            ' correction at once. Nodes already moved keep their new positions.
                            If MsgBox(TextDecoder.Decode("", 59727) & Me.Project.GeneralInfo.pan & TextDecoder.Decode("", 57623), BinaryResources.GetInt(ArgSlotFifteen), UnitConversions.AppTitle & TextDecoder.Decode("", 58603)) = BinaryResources.GetInt(18) Then
                                Exit Sub
                            End If
                            askUser = (BinaryResources.GetInt(1) And &HFF) <> 0
                        End If
                        ' Only the first node of the pair moves, taking the second node's X and Y.
                        ' Its Z is kept.
                        Me.Project.Nodes(first).X = Me.Project.Nodes(second).X
                        Me.Project.Nodes(first).Y = Me.Project.Nodes(second).Y
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Update path. It attaches the project and rebuilds the model from the two surface lists, then
    ''' preprocesses each stage. Unlike the full import path, it does not call CorrectIllMesh and
    ''' does not set the pending value.
    ''' </summary>
    Public Sub New(ByRef model As CountryLookup.ProjectModel, ByRef surfaceList As System.Collections.Generic.List(Of FEsurface3D), ByRef secondSurfaceList As System.Collections.Generic.List(Of FEsurface3D))
        Me.Project = model
        ImportModelinSystematicFEM_update(surfaceList, secondSurfaceList)
        For stage As Integer = BinaryResources.GetInt(1) To Nstages Step BinaryResources.GetInt(0)
            update3DFEMpreprocessing(stage)
        Next
    End Sub

    ''' <summary>
    ''' Turns one pile renderer into an FEpile3D. It copies the renderer's stage activity and gets
    ''' element properties and graphics per segment. Helical piles get these through their anchor,
    ''' and other piles through Li and the non-helical sections. It then creates one beam per
    ''' element between the nodes at each segment's lower and upper length. Finally it links the
    ''' beams, appends the pile to Piles and attaches its point load.
    ''' </summary>
    Friend Sub addPile(ByRef section As SummaryTableBuilder.DesignSection, ByRef renderer As MOD_PileClass.Pile)
        Dim digits As Integer = BinaryResources.GetInt(3)
        ' This one array object is handed to every segment beam and to the pile.
        Dim active(Nstages + BinaryResources.GetInt(0) - 1) As Boolean
        Dim beams As System.Collections.Generic.List(Of FEgenericBeam3D)
        Dim elements As System.Collections.Generic.List(Of FEbeamEuler3D)
        Dim sections As System.Collections.Generic.List(Of Graphics3DbeamSection)
        Dim lengths As System.Collections.Generic.List(Of Lsection) = Nothing
        Dim pile As FEpile3D
        For stage As Integer = BinaryResources.GetInt(1) To Nstages Step BinaryResources.GetInt(0)
            active(stage) = renderer.IsActive(stage)
        Next
        beams = New System.Collections.Generic.List(Of FEgenericBeam3D)()
        elements = ListOfPileElements(renderer.MyPile)
        sections = New System.Collections.Generic.List(Of Graphics3DbeamSection)()
        If renderer.IsHelical() Then
            Dim anchor As MOD_Helical.Helical_Anchor = CountryLookup.HelicalAnchors(renderer.MyPile.Index)
            ' For helical piles, lengths and sections come back from this call. The segment loop
            ' below indexes both of them and elements by the same index, so each must have at
            ' least as many entries as elements.
            elements = ListOfPileElementsHelical(anchor, sections, renderer.MyPile, lengths)
        Else
            elements = ListOfPileElements(renderer.MyPile)
            lengths = renderer.MyPile.Li
            ' Each graphic is chosen through the NonHelicalIndex of the Li entry with the same
            ' index, so Li and the element list must line up one to one.
            For segment As Integer = BinaryResources.GetInt(1) To elements.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                sections.Add(getPileGraphicOjbject(CountryLookup.Project3D.NonHelicalSections(renderer.MyPile.Li(segment).NonHelicalIndex), Color.IndianRed))
            Next
        End If
        For segment As Integer = BinaryResources.GetInt(1) To elements.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            ' Segment ends are looked up by their length along the pile, using the bounds of the
            ' matching Lsection. All end coordinates are then rounded to the number of decimals
            ' held in digits.
            Dim startNode As FEnode3D = renderer.MyPile.getNodeAtL(lengths(segment).LowerBound)
            Dim endNode As FEnode3D = renderer.MyPile.getNodeAtL(lengths(segment).UpperBound)
            Dim graphic As Graphics3DbeamSection = sections(segment)
            Dim beam As FEgenericBeam3D = New FEgenericBeam3D(TextDecoder.Decode("", 59169) & CStr(segment), BinaryResources.GetInt(0), Math.Round(startNode.x, digits), Math.Round(startNode.y, digits), Math.Round(startNode.z, digits), Math.Round(endNode.x, digits), Math.Round(endNode.y, digits), Math.Round(endNode.z, digits), active, graphic, BinaryResources.GetInt(0) <> 0)
            ' Refinement is the pile's fixed length plus its free length, divided by one resource
            ' constant. It therefore has the same value for every segment of a given pile.
            Dim refinement As Double = (renderer.Lfix() + renderer.Lfree()) / BinaryResources.GetDouble(195)
            beam.addMeshRefinement(refinement)
            ' Section stiffness comes from the element with the same index. The two trailing
            ' values both come from one resource entry.
            beam.ModifyProperties(elements(segment).E, elements(segment).G, elements(segment).A, elements(segment).Iy, elements(segment).Iz, elements(segment).J, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            beams.Add(beam)
        Next
        pile = New FEpile3D(TextDecoder.Decode("", 59137), active, beams)
        ' ConnectSegment is called once, after the segment list is complete.
        pile.ConnectSegment()
        ' Each call appends a new pile, so calling this twice for the same renderer adds the pile
        ' twice.
        Me.Piles.Add(pile)
        addPileLoads(BinaryResources.GetInt(1) <> 0, renderer, pile)
    End Sub

    Public Sub AddHelicalplates(ByRef anchor As MOD_Helical.Helical_Anchor)
        For plate As Integer = BinaryResources.GetInt(0) To anchor.MyPlates.Count() - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
        Next
    End Sub

    ''' <summary>
    ''' Builds a single point load for the pile, with one value per stage. When loads are not
    ''' skipped, the X and Y shears start from the primary value and switch to the secondary value
    ''' when the secondary's magnitude exceeds it. For example, a primary of 10 and a secondary of
    ''' -15 give -15, because 15 &gt; 10. Stages skipped here keep 0, since newly declared Double
    ''' arrays start at zero.
    ''' </summary>
    Public Sub addPileLoads(ByRef skipLoads As Boolean, ByRef renderer As MOD_PileClass.Pile, ByRef pile As FEpile3D)
        Dim loadX(Nstages + BinaryResources.GetInt(0) - 1) As Double
        Dim loadY(Nstages + BinaryResources.GetInt(0) - 1) As Double
        Dim loadZ(Nstages + BinaryResources.GetInt(0) - 1) As Double
        Dim momentX(Nstages + BinaryResources.GetInt(0) - 1) As Double
        Dim momentY(Nstages + BinaryResources.GetInt(0) - 1) As Double
        Dim momentZ(Nstages + BinaryResources.GetInt(0) - 1) As Double
        Dim shearX As Double
        Dim shearY As Double
        For stage As Integer = BinaryResources.GetInt(1) To Nstages Step BinaryResources.GetInt(0)
            If Not skipLoads Then
                shearX = renderer.MyLoads.HorizontalXPrimary(stage)
                If Math.Abs(renderer.MyLoads.HorizontalXSecondary(stage)) > shearX Then
                    shearX = renderer.MyLoads.HorizontalXSecondary(stage)
                End If
                shearY = renderer.MyLoads.HorizontalYPrimary(stage)
                If Math.Abs(renderer.MyLoads.HorizontalYSecondary(stage)) > shearY Then
                    shearY = renderer.MyLoads.HorizontalYSecondary(stage)
                End If
                loadX(stage) = shearX
                loadY(stage) = shearY
                ' The axial load and the two moments are stored with reversed sign, so an
                ' AxialPrimary of 50 becomes a loadZ of -50.
                loadZ(stage) = -renderer.MyLoads.AxialPrimary(stage)
                momentX(stage) = -renderer.MyLoads.MomentResults(stage)
                momentY(stage) = -renderer.MyLoads.ExtraResultsH(stage)
            End If
        Next
        ' The load sits at the start coordinates of one segment, chosen by a resource index. It
        ' reuses the pile's isActive array, so it is active in the same stages as the pile.
        Dim load As FEpointload3D = New FEpointload3D(pile.pileSegments(BinaryResources.GetInt(1)).xs, pile.pileSegments(BinaryResources.GetInt(1)).ys, pile.pileSegments(BinaryResources.GetInt(1)).zs, loadX, loadY, loadZ, momentX, momentY, momentZ, pile.isActive)
        pile.addpointload(load)
    End Sub

End Class
