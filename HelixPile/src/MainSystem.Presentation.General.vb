' Maps a center case number (0 to 5) to two search options and a trial circle center for slope
' stability, and copies slope search settings from one object to another. The two Boolean lookups
' and the center routine use the same case value, so they must be read together. Cases 2 and 3
' give exact coordinates and a center measured from a wall. Cases 0, 1, 4 and 5 use the center
' stored in the settings. Values outside 0 to 5 leave results at their defaults.
Imports System.Windows.Forms.DataVisualization.Charting
Imports DevExpress.XtraPrinting.Native
Imports Microsoft.Office.Interop

Partial Module SlopeStability2

    ''' <summary>
    ''' Set when the module initializes; it is True whenever the integer resource at index 0 is
    ''' nonzero.
    ''' </summary>
    Public DefaultFlag As Boolean = BinaryResources.GetInt(0) <> 0
    ''' <summary>
    ''' Names for the centerCase argument. The routines below switch on the bare integers, so these
    ''' names and the case numbers must stay in step.
    ''' </summary>
    Public Const CenterCase0 As Integer = 0
    Public Const CenterCase1 As Integer = 1
    Public Const CenterCase2 As Integer = 2
    Public Const CenterCase3 As Integer = 3
    Public Const CenterCase4 As Integer = 4
    Public Const CenterCase5 As Integer = 5
    ''' <summary>
    ''' Public list created empty when the module initializes; no routine in this module reads or
    ''' fills it.
    ''' </summary>
    Public SlopeCandidates As New List(Of NailAnalysisContext)

    ''' <summary>
    ''' Returns True only for cases 0 and 2. Any centerCase outside 0 to 5 matches no branch, so the
    ''' function returns the Boolean default, False. Example: case 2 gives True here and True from
    ''' SlopeReturnUseExactCoord, while case 0 gives True here but False there.
    ''' </summary>
    Public Function SlopeReturnUseSingleCenterRad(ByRef centerCase As Integer, ByRef flag As Boolean) As Boolean
        Select Case centerCase
            Case 0
                SlopeReturnUseSingleCenterRad = True
            Case 1
                SlopeReturnUseSingleCenterRad = False
            Case 2
                SlopeReturnUseSingleCenterRad = True
            Case 3
                SlopeReturnUseSingleCenterRad = False
            Case 4
                SlopeReturnUseSingleCenterRad = False
            Case 5
                SlopeReturnUseSingleCenterRad = False
        End Select
    End Function

    ''' <summary>
    ''' Returns True only for cases 2 and 3, the same cases in which SlopeCenterAdjustCenter anchors
    ''' the center to a wall. Unmatched values return False.
    ''' </summary>
    Public Function SlopeReturnUseExactCoord(ByRef centerCase As Integer, ByRef flag As Boolean) As Boolean
        Select Case centerCase
            Case 0
                SlopeReturnUseExactCoord = False
            Case 1
                SlopeReturnUseExactCoord = False
            Case 2
                SlopeReturnUseExactCoord = True
            Case 3
                SlopeReturnUseExactCoord = True
            Case 4
                SlopeReturnUseExactCoord = False
            Case 5
                SlopeReturnUseExactCoord = False
        End Select
    End Function

    ''' <summary>
    ''' Writes the trial center into centerX and centerY by reference. A centerCase outside 0 to 5
    ''' matches no branch and leaves both outputs as the caller passed them in.
    ''' </summary>
    Public Sub SlopeCenterAdjustCenter(ByRef centerCase As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef settings As SlopeSearchSettings, ByRef centerX As Double, ByRef centerY As Double)
        Select Case centerCase
            ' Cases 0, 1, 4 and 5 all take the fixed center stored in settings.
            Case 0, 1
                centerX = settings.CenterX
                centerY = settings.CenterY
            Case 2, 3
                ' Cases 2 and 3 measure from the wall at the index read from the resource: X is
                ' the wall's X plus settings.LeftX, and Y is its top plus settings.TopY. Example:
                ' a wall X of 10 with LeftX of -3 gives centerX 7, and a top of 5 with TopY of 4
                ' gives centerY 9. The index must be valid for section.Walls, or the lookup
                ' throws.
                centerX = section.Walls(BinaryResources.GetInt(1)).MyWall.X + settings.LeftX
                centerY = section.Walls(BinaryResources.GetInt(1)).MyWall.Top + settings.TopY
            Case 4
                centerX = settings.CenterX
                centerY = settings.CenterY
            Case 5
                centerX = settings.CenterX
                centerY = settings.CenterY
        End Select
    End Sub

    ''' <summary>
    ''' Copies search settings one field at a time from source to target. Target is passed ByRef, so
    ''' the assignments reach the caller's variable even if SlopeSearchSettings is a value type. Any
    ''' field not assigned below keeps the target's own value.
    ''' </summary>
    Public Sub CopySlopeSearch(ByRef source As SlopeSearchSettings, ByRef target As SlopeSearchSettings, ByRef copySoilCodes As Boolean)

        target.Type = source.Type

        target.nIter = source.nIter
        target.Tolerance = source.Tolerance

        target.LeftX = source.LeftX
        target.RightX = source.RightX
        target.XSteps = source.XSteps
        target.TopY = source.TopY
        target.BottomY = source.BottomY
        target.YSteps = source.YSteps
        target.Rotation = source.Rotation
        target.CenterX = source.CenterX
        target.CenterY = source.CenterY
        target.DeltaX = source.DeltaX
        target.DeltaZ = source.DeltaZ

        target.CenterSearchMethod = source.CenterSearchMethod
        target.UseUserSurface = source.UseUserSurface

        target.UseExactRadius = source.UseExactRadius
        target.R_StartType = source.R_StartType
        target.Rs_FromBot = source.Rs_FromBot
        target.Rs_FromSub = source.Rs_FromSub
        target.R_Start = source.R_Start
        target.R_FinType = source.R_FinType
        target.Rf_StrP = source.Rf_StrP
        target.FinishRadiusEL = source.FinishRadiusEL
        target.FinishRadius = source.FinishRadius
        target.RadiusCount = source.RadiusCount
        target.UseRadiiPoints = source.UseRadiiPoints
        ' Only the X and Y coordinates of the radius start and end points are written, so target's
        ' own RPstart and RPfinish point holders are not replaced by those of source.
        target.RPstart.X = source.RPstart.X
        target.RPstart.Y = source.RPstart.Y
        target.RPfinish.X = source.RPfinish.X
        target.RPfinish.Y = source.RPfinish.Y

        target.IncludeAct = source.IncludeAct
        target.IncludePas = source.IncludePas

        target.A_act = source.A_act
        target.PassiveArea = source.PassiveArea

        target.Sweep_Act = source.Sweep_Act
        target.Sweep_Pas = source.Sweep_Pas
        target.Sweep_ActUse = source.Sweep_ActUse
        target.Sweep_PasUse = source.Sweep_PasUse
        target.Sweep_ActN = source.Sweep_ActN
        target.Sweep_PasN = source.Sweep_PasN

        target.VER_Type = source.VER_Type
        target.VER_Ndiv = source.VER_Ndiv
        target.SUP_Type = source.SUP_Type
        target.UseWallShear = source.UseWallShear
        target.UseWallVult = source.UseWallVult
        target.SliceWidth = source.SliceWidth
        target.nMIN = source.nMIN

        target.L3D_Type = source.L3D_Type
        target.L3D_Ymin = source.L3D_Ymin
        target.L3D_Yplus = source.L3D_Yplus

        target.CenterSearchMethod = source.CenterSearchMethod
        target.UseSingleRadius = source.UseSingleRadius
        target.rSingle = source.rSingle

        target.Option_IncreaseBaseShearDueToTiebacks = source.Option_IncreaseBaseShearDueToTiebacks
        target.MP_mEXP = source.MP_mEXP
        target.MP_vEXP = source.MP_vEXP
        target.MP_FSinitial = source.MP_FSinitial
        target.MP_LamdaZero = source.MP_LamdaZero
        target.MP_ApplyForceCorrectionsForNails = source.MP_ApplyForceCorrectionsForNails

        target.UseTensionCrack = source.UseTensionCrack
        target.Crack_FillWithWater = source.Crack_FillWithWater
        target.Crack_Depth = source.Crack_Depth
        target.Crack_Auto = source.Crack_Auto

        target.UseBlockAnalysis = source.UseBlockAnalysis
        target.BlockPointStart = source.BlockPointStart
        target.BlockPointEnd = source.BlockPointEnd
        target.BL_Ndiv = source.BL_Ndiv

        ' The soil code fields are copied only when copySoilCodes is True. When it is False,
        ' target keeps its own UseCustomSoilCode, SoilCode_Index and SoilCode_Case while every
        ' other field listed here is still overwritten.
        If copySoilCodes Then
            target.UseCustomSoilCode = source.UseCustomSoilCode
            target.SoilCode_Index = source.SoilCode_Index
            target.SoilCode_Case = source.SoilCode_Case
        End If

        target.SoilNails_CalculateMobilizationFromIteration = source.SoilNails_CalculateMobilizationFromIteration
        target.SoilNails_MobilizationInteractionFactor = source.SoilNails_MobilizationInteractionFactor
        target.SoilsNails_MinMobilizationFactor = source.SoilsNails_MinMobilizationFactor

        ' The automatic search bounds and limits are copied as they stand. No check is made that
        ' each minimum is below its maximum or that the step and point counts are positive.
        target.AUTO_Use = source.AUTO_Use
        target.AUTO_DXi = source.AUTO_DXi
        target.AUTO_DYi = source.AUTO_DYi
        target.AUTO_nP = source.AUTO_nP
        target.AUTO_XLmin = source.AUTO_XLmin
        target.AUTO_XLmax = source.AUTO_XLmax
        target.AUTO_XRmin = source.AUTO_XRmin
        target.AUTO_XRmax = source.AUTO_XRmax
        target.AUTO_MaxIter = source.AUTO_MaxIter
        target.AUTO_MultiThread = source.AUTO_MultiThread
        target.AUTO_MultiSurface = source.AUTO_MultiSurface

        ' Force tolerance and the algorithm choice travel with the rest, so a copied target runs
        ' an automatic search under the same convergence settings as source.
        target.ForceTolerance = source.ForceTolerance
        target.ExamineForceTol = source.ExamineForceTol
        target.AutoSearchAlgorithm = source.AutoSearchAlgorithm

        target.UseFactorForTiebackShear = source.UseFactorForTiebackShear
        target.FactorTiebackShear = source.FactorTiebackShear
        target.IgnoreTiebackNormalAtWall = source.IgnoreTiebackNormalAtWall

        target.UseAvailableNailShearMethod = source.UseAvailableNailShearMethod
        target.LimitNegativeAngle = source.LimitNegativeAngle
        target.NegAngLim = source.NegAngLim

        target.ForceUltimateWallShear = source.ForceUltimateWallShear

        target.UseWavePressures = source.UseWavePressures
        target.UseWavePressuresOnSurface = source.UseWavePressuresOnSurface
        target.WaveSurfaceAdjustmentFactor = source.WaveSurfaceAdjustmentFactor

        target.DrivingSideMode = source.DrivingSideMode

        target.UseRu = source.UseRu
        target.Ru = source.Ru

        target.HoekBrownMode = source.HoekBrownMode
        target.SOILREINF_TYPE = source.SOILREINF_TYPE

    End Sub

End Module
