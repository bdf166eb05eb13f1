Partial Module MOD_Footings
    Partial Public Class Footing
        Public id As Integer ' id of footing (in list of footings)
        Public Name As String
        Public TAG As String
        'Footing is comprised with a connecting pile cap and group of piles FootingPile()

        Public MaterialType As Integer = 0
        Public Const MAT_CONC As Integer = 0
        Public Const MAT_STEEL As Integer = 1

        Public zg As Double
        Public ConcMatIndex As Integer 'Conc material
        Public RebarMatIndex As Integer 'Re bar material
        Public T As Double
        Public r, chamfer As Double ' Radius and chamfer
        Public Dx, Dy As Double 'Diameter (shape of circle)
        Public nMin As Double 'number of sides (min)
        Public Dyw As Double 'Diameter in water
        Public Shape As Integer
        Public Const Shape_Rect As Integer = 0
        Public Const Shape_CIRC As Integer = 1
        Public Const Shape_TRIANGLE As Integer = 2
        Public Const Shape_HEX As Integer = 3
        Public Const Shape_OCT As Integer = 4
        Public Const Shape_USER As Integer = 5
        ''' The Shape codes by name.
        Public Enum FootingGeometry As Integer
            Rectangular = Shape_Rect
            Circular = Shape_CIRC
            Triangle = Shape_TRIANGLE
        End Enum
        ''' <summary>
        ''' IsActive, P, the loads and the load flags are indexed by stage. Footings_RecheckStages
        ''' resizes them together.
        ''' </summary>
        Public IsActive() As Boolean
        Public IsSurface As Boolean
        Public TreatAsPointLoad() As Boolean 'Average load within the footing is treated as a load located at the center
        Public AverageLoad() As Boolean 'Average load within the footing
        Public Vx() As Double 'Unitary values
        Public Vy() As Double 'Unitary values
        Public Mx() As Double
        Public Myy() As Double
        Public Torsion() As Double
        Public WallIndex As Integer


        ' SLOPESTABM6 OPTIONS -------------------------------
        Public ElasticityEquation As Integer 'Choose elasicity equation. Not applicable when using matrix solution
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath
        Public DetectPathPlan As MOD_NewDrawingFunctions.DetectionPath
        '-----------------------------------------------------
        Public Piles As New List(Of FootingPile)
        Public RES As New DeformationPlotHelpers.PileCapResults
        ' DESIGN OPTIONS
        Public PilesAreFixed As Boolean
        Public PileCapLatLoadSharePercent As Double
        Public LoadingMode As Integer = 0
        Public Const LoadingModeType_OneLoad As Integer = 0
        Public Const LoadingModeType_LoadGroups As Integer = 1
        Public MyLoads As New List(Of Loads.LoadGroup) ' Used for multiple load cases (up to 12 and up to 10 loading groups
        Public LateralGroupMode As Integer = 0
        Public VerticalGroupMode As Integer = 0
        Public Const GroupMode_Ignore As Integer = -1
        Public Const GrouMode_Default As Integer = 0
        Public Const GroupMode_UserIndividual As Integer = 1
        ''' <summary>
        ''' These three constants share the value 2. Which meaning applies depends on whether it is
        ''' stored in LateralGroupMode or VerticalGroupMode.
        ''' </summary>
        Public Const GroupMode_PoulosDavisFloating As Integer = 2
        Public Const GroupMode_LateralXYindendent As Integer = 2
        Public Const GroupMode_VerticalSingle As Integer = 2
        Public TreatAsPileRaft As Boolean
        Public IgnorePileCapWeight As Boolean
        Public RigidPerimeterConnection As Boolean = False
        Public PileRaftPileMethod As Integer
        Public Const PileRaftPileMethod_Default As Integer = 0
        Public Const PileRaftPileMethod_GroupMultiplies As Integer = 1
        Public PileRaftSoilSpringMethod As Integer = 0
        Public PileRaftLateralResMethod As Integer = 0
        Public Const PileRaftSoilSpringMethod_Center As Integer = 0
        Public Const PileRaftSoilSpringMethod_AtEachPT As Integer = 1
        Public RunTimeSidewallSprings As New List(Of slabSpring)
        Public RestrainSlabSprings As New List(Of slabSpring)
        Public pilegroupAnalysis As MOD_PyPileGroup.Pilegroup 'PyPile pilegroup object
        Public CapMeshResults As New List(Of DeformationPlotHelpers.DeformationPlot)
        Public CapMeshResultsDyn As New List(Of List(Of DeformationPlotHelpers.DeformationPlot))
        Public soilMeshResults As New List(Of DeformationPlotHelpers.PileGraphicsData)
        Public UserPerimeter As New SurfaceLineModule.SurfaceLine
        Public MyAreaLoads As New List(Of MOD_AreaLoad.AreaLoad)
        Public MyLinearLoads As New List(Of LinearLoadModule.LinearLoad)
        '--------------- Graphics objects
        ' Loads
        Private graphicObjectsLoads As New List(Of GraphicsObjectInt)
        Private graphicObjectsLoadswords As New List(Of text3D)
        '>>>>>>>>>>>>> Slab
        Private graphicObjectsSlab As New List(Of GraphicsObjectInt)
        Private graphicsObjectsSlabReinf As New List(Of GraphicsObjectInt)
        ''' <summary>
        ''' Shared flags apply to the drawing of every footing.
        ''' </summary>
        Public Shared ShowTopReinforcementBars As Boolean = False
        Public Shared ShowBottomReinforcementBars As Boolean = False
        Public Shared ShowReinforcementNames As Boolean = True
        Public Shared ShowPunchingChecks As Boolean = False
        Public Shared ShowPunchingChecksTensionOnly As Boolean = False

        Private graphicObjects3dSoil As New List(Of GraphicsObjectInt)
        '-----------------Design optimization -----------------
        Public SlabStrips As New List(Of StripModel.SlabStrip)
        Public PreferredReinforcements As New StripModel.PreferredReinforcements
        '----------------------------SLab checks
        Public TreatAsSlab As Boolean = True 'determines if the footing is designed as slab + flexure
        Public RAT_MAX_STR As Double = 0 'Max strength value (used for the plot)
        Public RAT_MAX_STR_MOMENT As Double = 0 'Max strength value for flexure
        Public RAT_MAX_STR_SHEAR As Double = 0 'Max strength for two way shear
        Public PunchingResults As New StripModel.SummaryTableBuilder 'Punching shear results
        Public SteelMatIndex As Integer = 0 ' Only valid if footing is steel
        ' Perimeter walls
        Public UseSideWalls As Boolean = False
        Public Hwalls As Double = 3 ' height of walls
        Public Twalls As Double = 2  ' thickness of walls
        Public SideWalls As New List(Of PerimeterWall)

        Public FlowDirectionCalcRAD As Double() ' Used when inclined piles are present in a cap

        Public Sub New(Optional ByVal OptionSetTag As Boolean = False)
            Name = "New Footing"
            TAG = " "
        End Sub
        ''' <summary>
        ''' With no side walls, or a negative Hwalls, the top is the cap top z + T. For example, z =
        ''' 10, T = 2 and Hwalls = 3 give 15.
        ''' </summary>
        Public Function GetSideWallElevationTOP() As Double
            'Top of sidewalls (if walls are above the cap, this is measured at the top of the cap)
            If UseSideWalls = False Then
                Return z + T
            ElseIf Hwalls >= 0 Then
                Return z + T + Hwalls
            Else
                Return z + T
            End If
        End Function
        ''' <summary>
        ''' With no side walls, or a non-negative Hwalls, the bottom is the cap elevation z.
        ''' </summary>
        Public Function GetSideWallElevationBOTTOM() As Double
            'Bottom of sidewalls (if walls are above the cap, this is the elevation at the bottom of the cap)
            If UseSideWalls = False Then
                Return z
            ElseIf Hwalls >= 0 Then
                Return z
            Else
                Return z - Hwalls
            End If
        End Function
    End Class
End Module
