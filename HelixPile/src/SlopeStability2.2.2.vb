Partial Module SlopeStability2

    Public Class NailAnalysisContext
        Public LeftSlipData As New SlopeAnalysis
        Public RightSlipData As New SlopeAnalysis
        Public GroundSurface As New SurfaceLineModule.SurfaceLine
        Public WaterSurface As New SurfaceLineModule.SurfaceLine
        Public SectionSurface As New SurfaceLineModule.SurfaceLine
        Public MyN As Integer
        Public DesignSet As SummaryTableBuilder.DesignSection
        Public ProjectOptions As SoilCodeDefaults.SoilCodeSet
        Public DR_Side As Integer
        Public Geometry As BoringHelpers.Boring
        Public Obstructions As List(Of EarthPressure.SoilLayer2)
        Public Options As SlopeSearchSettings
        Public Windex As Integer
        Public SlipPoints(,) As SlipPoint
        Public GroupIndex As Integer
        Public Strengths(), Weights() As Double
        Public UseFlag As Boolean
        Public MinFactor, MaxFactor As Double
        Public MainForm As HelixPile.FormMainNew
        Public Stage As Integer = 0
        Public IncludeWater As Boolean = False
        ' The last successful evaluation of this context: its result and slices, the solver that gave
        ' them, and whether the context changed since (clean only after a success).
        Public Result As New SlopeAnalysis
        Public Solver As SlopeAnalysis
        Public IsDirty As Boolean = True
    End Class

    Public Structure SlopeSearchSettings
        'PROFILE DEFINTION
        Public Type As Integer 'TYPE OF Profile
        'MESH GENERATION PARAMs
        Public nIter As Integer
        Public Tolerance As Double 'accuracy of search control
        Public LeftX, RightX As Double 'min and max X value in search
        Public XSteps As Integer 'number of x divisions
        Public TopY, BottomY As Double 'min and max y value
        Public YSteps As Integer
        Public Rotation As Double
        Public CenterX, CenterY As Double
        Public DeltaX As Double
        Public DeltaZ As Double

        'BASIC CONFIG PARAMs 
        Public UseUserSurface As Boolean 'option to use the user input slope (not generated) 
        Public UseExactRadius As Boolean 'option to compute radii points exactly as intersections with slope (does not work for all cases) 
        Public R_StartType As Integer 'mode.. {fixed distance below bottom of excavation, from bottom of subgrade space}
        Public Rs_FromBot As Double
        Public Rs_FromSub As Double
        Public R_Start As Double 'elevation of the firts radius points
        Public R_FinType As Integer 'mode.. {fixed distance below bottom of excavation, or SP above top of last layer}
        Public Rf_StrP As Double
        Public FinishRadiusEL As Double
        Public FinishRadius As Double 'elevation of the last radius points
        Public RadiusCount As Integer 'number of center points control
        Public UseRadiiPoints As Boolean 'option to use specified radii points (RS, RF) 
        Public RPstart As GraphDrawing2.DataPoint 'radii points start 
        Public RPfinish As GraphDrawing2.DataPoint 'radii points finish
        Public IncludeAct As Boolean 'include active zone
        Public IncludePas As Boolean 'include passive zone
        Public A_act As Double 'angle of radii for active zone
        Public PassiveArea As Double 'angle of radii for passive zone points
        Public Sweep_Act As Double 'sweep angle
        Public Sweep_Pas As Double 'sweep angle
        Public Sweep_ActUse As Boolean 'Use sweep angle for active zone
        Public Sweep_PasUse As Boolean 'Use sweep angle
        Public Sweep_ActN As Integer 'number of divisions in sweep
        Public Sweep_PasN As Integer 'number of divisions in sweep
        Public VER_Type As Integer 'type of morphing that is to be performed ADVANCED, SIMPLIFIED
        Public VER_Ndiv As Integer 'number of divisions in slice boundary mixing line for drucker-prager and mohr coulomb soil model
        Public SUP_Type As Integer 'controls the position of the center points {sloped, normal}
        Public SOILREINF_TYPE As Integer
        Public UseWallShear As Boolean 'Use wall shear stresses
        Public UseWallVult As Boolean 'Use wall ultimate 
        'NAIL BONDING, EFFECTIVE LENGTH and DISTRIBUTION
        Public SliceWidth As Double 'discretization length of groundnail
        Public nMIN As Double
        'NAIL LIMITS
        Public L3D_Type As Integer
        Public L3D_Ymin As Double
        Public L3D_Yplus As Double 'for perpendicular

        'ADVANCED SEARCH SETTINGS
        Public CenterSearchMethod As Integer
        Public UseSingleRadius As Boolean
        Public rSingle As Double
        'Modified Petterson
        Public Option_IncreaseBaseShearDueToTiebacks As Boolean
        Public MP_mEXP As Double
        Public MP_vEXP As Double
        Public MP_FSinitial As Double
        Public MP_LamdaZero As Double
        Public MP_ApplyForceCorrectionsForNails As Boolean
        Public NailRowCount As Integer 'solving procedure = STATIC_FS_ITER, STATIC_SEARCHDUAL_ITER, STATIC_SEARCHDUAL_SINGLE
        'CONSTRAINT LINES
        Public WaterProfile, CrackProfile, SurchargeProfile, LoadProfile As PathDetection.PathShape
        Public UseTensionCrack As Boolean
        Public Crack_FillWithWater As Boolean
        Public Crack_Depth As Double
        Public Crack_Auto As Boolean

        'BLOCK ANALYSIS
        Public UseBlockAnalysis As Boolean
        Public BlockPointStart, BlockPointEnd As GraphDrawing2.DataPoint
        Public BL_Ndiv As Integer 'numeber of slices..

        Public UseCustomSoilCode As Boolean
        Public SoilCode_Index As Integer
        Public SoilCode_Case As Integer 'active or passive

        Public IsNailLayoutFixed As Boolean
        'SOIL NAILS INTERACTION FACTORS
        Public SoilNails_CalculateMobilizationFromIteration As Boolean 'false to our old method using input mobilization interaction factor
        Public SoilNails_MobilizationInteractionFactor As Double 'mobilization interaction factor for soil nails coincidence.
        Public SoilsNails_MinMobilizationFactor As Double 'minimum mobilization factor for soil nails, such as to not allow zero to be produced.
        Public IsNailSpacingFixed As Boolean
        Public AUTO_Use As Boolean 'options used to find critical surface excluding the entered
        Public AUTO_DXi, AUTO_DYi As Double 'incremental that will be added to current values 
        Public AUTO_nP As Integer 'variation points due to AUTO_DXi and AUTO_DYi
        Public AUTO_XLmin, AUTO_XLmax As Double
        Public AUTO_XRmin, AUTO_XRmax As Double
        Public AUTO_MaxIter As Integer
        Public ForceTolerance As Double
        Public ExamineForceTol As Boolean 'search within the specified range
        Public AUTO_MultiSurface As Boolean 'check intersection between the first and second surface only compute second surface min if intersection
        Public AUTO_MultiThread As Boolean 'Perform all operations in a multi-threaded parallel thread.
        'tie back shear calculation methods
        Public UseFactorForTiebackShear As Boolean
        Public FactorTiebackShear As Double
        Public IgnoreTiebackNormalAtWall As Boolean 'IF SET, tiebacks will not increase the hydrostatic pressure at the excavation wall
        Public UseAvailableNailShearMethod As Boolean 'OPTION TO USE THE EXACT DESIGN APPROACH BUT LIMITED TO AVAILABLE SHEAR STRNESGHT
        'Negative and small angle limits
        Public LimitNegativeAngle As Boolean
        Public ForceUltimateWallShear As Boolean
        Public NegAngLim As Double
        Public LimitAngleSmall As Boolean
        Public PosAngLim As Double
        'wave pressures.. 
        Public UseWavePressures As Boolean
        Public UseRu As Boolean
        Public Ru As Double
        Public HoekBrownMode As Integer
        Public AngleConstraintsEnabled As Boolean
        Public MinAngle As Double
        Public MaxAngle As Double
        Public AutoSearchAlgorithm As Integer
        Public UseSoftLayerExploration As Boolean
        Public UseWavePressuresOnSurface As Boolean
        Public WaveSurfaceAdjustmentFactor As Double
        Public DrivingSideMode As Integer
    End Structure


    Public Structure SlipPoint
        Public X, Y As Double
        Public Weight, Offset As Double
        Public IsFixed, IsSelected As Boolean
        Public IsCreepInProgress As Boolean
        Public FS_TOTAL As Double
    End Structure

    Public Structure SlopeSurfaceData
        Public DR_Side As Integer
        Public Abscissas(), Ordinates(), NormalForces(), FrictionForces() As Double
        Public Depths(), Elevations() As Double
        Public ShearStresses(), Radii(), GravityLoads(), HorizontalLoads() As Double
        Public Stresses(), EffectiveStresses() As Double
        Public Intercepts(), JointForces(), Slopes(), Lengths(), Masses(), Normals(), AngleSines() As Double
        Public Offsets(), PorePressures() As Double
        Public Forces(), SliceSpacings(), Thicknesses(), UnitWeights(), Velocities(), Widths(), XCoordinates(), YCoordinates(), ZCoordinates() As Double
        Public DeltaTheta(), DeltaPhi() As Double
        Public AreaFactors(), Bases() As Double
        Public IsPhreatic, IsSubmerged As Boolean
        Public Alpha, Beta, Gamma2 As Double
        Public ProfileArray As PathDetection.PathShape()

    End Structure

End Module
