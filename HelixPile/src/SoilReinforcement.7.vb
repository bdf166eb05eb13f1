Imports DeepEx.GlobalVariables

Partial Module SoilReinforcement
    ' The value a support's optional number takes while the user has set none (and the behaviour
    ' text of a support type that has none).
    Public Const PROGRAM_NONAME As Integer = 0
    Partial Public Class Support
        Public Type As Integer
        Public Const KindNone As Integer = 0
        Public Const KindOne As Integer = 1
        Public Const KindTwo As Integer = 2
        Public Const KindHeelBlock As Integer = 3
        Public Const KindFour As Integer = 4
        Public Const KindFive As Integer = 5
        Public Const KindSix As Integer = 6
        Public Const KindSeven As Integer = 7
        Public Const KindEight As Integer = 8
        Public Const KindNine As Integer = 9
        Public Const KindTen As Integer = 10
        ''' <summary> Association with other support objects </summary>
        Public Tag As String
        ''' <summary> Support Index if it's a soil anchor or wall Index if its a wall strut </summary>
        Public Index As Integer
        ''' <summary> Wall Index for anchor or structural tie/waleBeam attached </summary>
        Public WallIndex As Integer
        ''' <summary> Opposite wall Index for the other side of the support if relevant (ie for a tie) </summary>
        Public WallIndexEnd As Integer

        ''' <summary> Index of parent waleBeam </summary>
        Public WaleBeamIndex As Integer
        Public WaleBeamIndexEnd As Integer
        ''' <summary> Geometry Vertical co-ordinate (Elevation Based) </summary>
        Public Elevation As Double
        ''' <summary> Geometry Horizontal co-ordinate as distance from wall (offset from wall) </summary>
        Public BaseOffset As Double

        Public IsActive() As Boolean
        ''' <summary> Support load </summary>
        Public AxialForces() As Double
        ''' <summary> Basic load (ie. in an earth pressure calc prior to multiplying by load factors) </summary>
        Public FxBasic() As Double
        ''' <summary> Design pre-stress load </summary>
        Public FxST() As Double
        ''' <summary> Support load based on loads from a spreadsheet-type calculation requirement </summary>
        Public FxEND() As Double
        ''' <summary> If the support is pre-stressed, then this is a check that the support is at its initial design pre-stress level.</summary>
        Public IsPrestressed() As Boolean
        Public Prestress() As Double
        ''' <summary> Is the end of the support fixed at the wall (eg. node at bolted wall connection, end support in strutted excavation) </summary>
        Public IsFixedatWall() As Boolean
        Public IsFixedatEnd() As Boolean

        Public AutoLength() As Boolean
        Public ResultsExist() As Boolean

        Public Elevations() As Double
        ''' <summary> Beam moment </summary>
        Public MomentsPrimary() As Double
        Public LayerForces() As Double
        Public Depths() As Double
        Public OverloadValues() As Double
        Public AxialForces2() As Double
        ''' <summary> From hoz. to axis of beam  </summary>
        Public Angle As Double
        ''' <summary> Stiffness  </summary>
        Public EI As Double
        Public EA As Double
        Public Spacing As Double
        ''' <summary> Unsupported anchor length (free length) Or  L(i)  unSupported length of waleBeam </summary>
        Public Lfree As Double
        ''' <summary> waleBeam support length </summary>
        Public Lfix As Double
        ''' <summary> Required length from wall Rankine fixity dist = Ta / Surcharge Anchor fixiry location from mid point of anchor  </summary>
        Public Rfix As Double
        ''' <summary> Horizontal unbraced length of support beam or anchor object = SpacingY * SIN(Angle) </summary>
        Public LuH As Double
        ''' <summary> Vertical unbraced anchor length (length within activeZone) </summary>
        Public LuV As Double
        ''' <summary> if Lu was manually defined then this is used for buckling </summary>
        Public UseCustomUnbraced As Boolean
        ''' <summary> spring constant shear </summary>
        Public Kx As Double
        Public LiveLoads() As Double
        ''' <summary> Thermal strain </summary>
        Public ThermalE() As Double
        ''' <summary> Temperature </summary>
        Public Temperature() As Double
        ''' <summary> Thermal load expansion coefficient </summary>
        Public BetaTemp As Double


        ''' <summary> Stress Safety Factor </summary>
        Public StressCheck() As Double
        Public SubgradeReactions() As Double
        Public UtilizationStr() As Double
        ''' <summary> For the axial support directions, this is the max. stress check at any distance along the support. For struts acting in bending, this stores the required geotechnical resistance for actual conditions? </summary>
        Public StressCheckMax As Double
        ''' <summary> Largest geotechnical stress check (StressCheck) over the stages; 0 with none. </summary>
        Public ReadOnly Property StressCheckMaxGEO As Double
            Get
                Dim m As Double = 0
                If StressCheck IsNot Nothing Then
                    For Each v As Double In StressCheck
                        m = Math.Max(m, v)
                    Next
                End If
                Return m
            End Get
        End Property
        ''' <summary> Largest structural utilization (UtilizationStr) over the stages; 0 with none. </summary>
        Public ReadOnly Property StressCheckMaxSTR As Double
            Get
                Dim m As Double = 0
                If UtilizationStr IsNot Nothing Then
                    For Each v As Double In UtilizationStr
                        m = Math.Max(m, v)
                    Next
                End If
                Return m
            End Get
        End Property
        Public LoadFactor As Double
        Public StressLimitB As Double

        ''' <summary> Support load (axial allowable) </summary>
        Public Pall() As Double
        ''' <summary> Support load (axial ultimate) </summary>
        Public Pult() As Double
        ''' <summary> Support load (axial allowable) for structural capacity </summary>
        Public PallSTR() As Double
        ''' <summary> Support load (axial allowable) for geotechnical capacity </summary>
        Public PallGEO() As Double
        ''' <summary> Support load (axial ultimate) for structural capacity </summary>
        Public PultSTR() As Double
        ''' <summary> Support load (axial ultimate) for geotechnical capacity </summary>
        Public PultGEO() As Double

        Public Pthermal() As Double
        Public Rmax As Double
        Public Rmin As Double

        Public SlabWidth As Double
        Public SpringStiffnessB As Double
        Public Depth() As Double
        Public DisplacementsEnd() As Double
        Public ForceFactorA As Double
        Public ForceFactorB As Double
        Public ForceFactorC As Double
        Public StageCountA As Integer
        Public SafetyFactor As Integer
        Public StageCountC As Integer

        Public AllowTension As Boolean
        Public kROT As Double
        Public FSP_MAX As Double
        Public FSP_MIN As Double
        Public AnglePlane As Double
        Public ename As Double
        Public TranslationalStiffness As Double
        Public UseElastoPlastic As Boolean
        Public UseMaterialStiff As Boolean
        Public MatIndex As Integer
        Public MatType As Integer
        Public ELPL_stiff As Double
        Public IsPile As Boolean
        Public IsPermanent As Boolean

        Public FS_ULT() As Double
        Public FS_GEO() As Double

        ''' <summary> Left </summary>
        Public LeftMoments() As Double
        ''' <summary>Right </summary>
        Public RightMoments() As Double
        Public AuxValue1() As Double
        Public AuxValue2() As Double
        Public AuxValue3() As Double
        Public AuxValue4() As Double
        Public AdhesionFactors() As Double
        Public AuxValue6() As Double
        Public AuxValue7() As Double
        Public AuxValue8() As Double
        Public AuxValue9() As Double
        Public AuxValue10() As Double
        Public MomentEffective As Double
        Public PileModel As PathDetection.PathShape
        Public IsHelicalAnchor As Boolean
        Public IsSlave As Boolean
        Public TreatSlabAsPlug() As Boolean

        Public AuxValue11() As Double
        Public StageLabel1() As String
        Public StageLabel2() As String
        Public Position As Integer
        Public Anchors() As Double
        Public HeelBlockConnectionIndex As Integer
        Public IsConnectedToHeelBlock As Boolean

        Public IncludeSecondaryPY As Boolean

        Public MyXML() As FormulaFormatting.FractionBuilder

        Public StrutSectionType As Integer
        Public PaccidentY() As Double
        Public PaccidentH() As Double
        ''' <summary> To use adjusted pre-stress force when the axial stiffness is adjusted. </summary>
        Public AdjustStiffness As Boolean
        ''' <summary> Used to modify the stiffness of the support to match specified connection strength </summary>
        Public StiffAdjustPercent As Double
        Public ShareReactionload As Boolean
        Public SharedSupportIndex As Integer
        Public ConnectionModel As ProfileModel.ProfileData
        Public BaseSpringMethod As Integer
        Public BaseSubgradeReaction As Double = PROGRAM_NONAME
        Public FemResults() As HelixPile.supportElement_FEMresults
        Public Footing As New FootingModule.FootingPile
        Public AnchorData As New MOD_HelicalPileResults.HelicalPileResults

        Public ReleaseSlabVerticalEnds As Boolean
        Public ReleaseEndReaction As Boolean

        Public SoilReinfStageParam As New List(Of AnchorModule.ReinforcementParameters)
        Public ChildSupports As New List(Of AnchorModule.StageArrays)
        Public AnchorLimit As Double
        Public IsContinuous As Boolean
        Public MinEccentricity As Double = PROGRAM_NONAME
        Public MinEccentricityY As Double = PROGRAM_NONAME
        Public AuxValue12() As Double
        Public AuxValue13() As Double

        Public MSE_ConnectionStrengthType As Integer = 0
        Public Const ConnectionTypeZero As Integer = 0
        Public Const ConnectionTypeOne As Integer = 1
        Public Const ConnectionTypeTwo As Integer = 2

        Public MSE_ConnectionPercent As Double = 88
        Public MSE_ConnectionStrengthUser As Double = PROGRAM_NONAME
    End Class

    Public Function GetSupportBehaviorString(ByRef iSupportType As Integer, ByRef w As Integer, ByRef indexNum As Integer, ByRef indexOther As Integer, ByRef AllowedGap As Boolean,
                                             ByRef SW() As Calculations.Tieback, ByRef strutBox As List(Of StrutFunctions.StrutSection)) As String
        Dim result As String = PROGRAM_NONAME
        Try
            Select Case iSupportType
                Case 0
                    If SW(w).UseWire = False Then
                        result = "Support always was active"
                    Else
                        result = "Wire"
                    End If
                Case 1
                    If strutBox(w).ModelAsElastic = False Then
                        result = "Support always was active"
                    Else
                        result = "Wire"
                    End If

                Case 2
                    If strutBox(w).ModelAsElastic = False Then
                        result = "Support always was active"
                    Else
                        result = "Wire"
                    End If

                Case 3
                    If indexOther < 0 Then result = "Support always was active"
                    If (indexOther < 0) = False And (indexNum < 0) = False AndAlso indexNum <> indexOther Then
                        result = "Wire"
                    End If
                Case 4
                    result = "Strut to Heel Block"
                Case 5
                    If AllowedGap = False Then
                        result = "Support always was active"
                    Else
                        result = "Wire"
                    End If
                Case 6
                    result = ""
            End Select
        Catch ex As Exception

        End Try
        Return result
    End Function

    Public Sub CopySupport(ByRef SupportFrom As Support, ByRef SupportTo As Support, ByRef UseGlobalMaxceeding As Boolean, CopyNumbers As Boolean, CopyInputVariables As Boolean)
        If CopyInputVariables = True Then
            SupportTo.Tag = SupportFrom.Tag
        End If
        SupportTo.Angle = SupportFrom.Angle
        SupportTo.AnglePlane = SupportFrom.AnglePlane
        SupportTo.AutoLength = SupportFrom.AutoLength

        SupportTo.AllowTension = SupportFrom.AllowTension
        SupportTo.StrutSectionType = SupportFrom.StrutSectionType
        SupportTo.ReleaseSlabVerticalEnds = SupportFrom.ReleaseSlabVerticalEnds
        SupportTo.ReleaseEndReaction = SupportFrom.ReleaseEndReaction

        SupportTo.EA = SupportFrom.EA
        SupportTo.EI = SupportFrom.EI
        SupportTo.ename = SupportFrom.ename
        SupportTo.BaseSpringMethod = SupportFrom.BaseSpringMethod

        SupportTo.BaseSubgradeReaction = SupportFrom.BaseSubgradeReaction
        SupportTo.FSP_MAX = SupportFrom.FSP_MAX
        SupportTo.FSP_MIN = SupportFrom.FSP_MIN
        SupportTo.Index = SupportFrom.Index
        SupportTo.IsPile = SupportFrom.IsPile
        SupportTo.IsPermanent = SupportFrom.IsPermanent
        SupportTo.IsSlave = SupportFrom.IsSlave
        SupportTo.IsHelicalAnchor = SupportFrom.IsHelicalAnchor

        SupportTo.kROT = SupportFrom.kROT
        SupportTo.TranslationalStiffness = SupportFrom.TranslationalStiffness
        SupportTo.Kx = SupportFrom.Kx

        SupportTo.Lfix = SupportFrom.Lfix
        SupportTo.Lfree = SupportFrom.Lfree
        SupportTo.LuH = SupportFrom.LuH
        SupportTo.LuV = SupportFrom.LuV

        SupportTo.Rmax = SupportFrom.Rmax
        SupportTo.Rmin = SupportFrom.Rmin
        SupportTo.Spacing = SupportFrom.Spacing
        SupportTo.Type = SupportFrom.Type
        SupportTo.UseCustomUnbraced = SupportFrom.UseCustomUnbraced
        SupportTo.UseElastoPlastic = SupportFrom.UseElastoPlastic
        SupportTo.WallIndex = SupportFrom.WallIndex
        SupportTo.WallIndexEnd = SupportFrom.WallIndexEnd
        SupportTo.BaseOffset = SupportFrom.BaseOffset
        SupportTo.Elevation = SupportFrom.Elevation
        SupportTo.Rfix = SupportFrom.Rfix

        SupportTo.MomentEffective = SupportFrom.MomentEffective
        SupportTo.IsHelicalAnchor = SupportFrom.IsHelicalAnchor
        SupportTo.WaleBeamIndex = SupportFrom.WaleBeamIndex
        SupportTo.WaleBeamIndexEnd = SupportFrom.WaleBeamIndexEnd

        SupportTo.MatIndex = SupportFrom.MatIndex
        SupportTo.UseMaterialStiff = SupportFrom.UseMaterialStiff
        SupportTo.MatType = SupportFrom.MatType
        SupportTo.ELPL_stiff = SupportFrom.ELPL_stiff
        SupportTo.Position = SupportFrom.Position
        SupportTo.IsConnectedToHeelBlock = SupportFrom.IsConnectedToHeelBlock
        SupportTo.HeelBlockConnectionIndex = SupportFrom.HeelBlockConnectionIndex
        SupportTo.BetaTemp = SupportFrom.BetaTemp
        SupportTo.AdjustStiffness = SupportFrom.AdjustStiffness
        SupportTo.SharedSupportIndex = SupportFrom.SharedSupportIndex
        SupportTo.ShareReactionload = SupportFrom.ShareReactionload
        SupportTo.StiffAdjustPercent = SupportFrom.StiffAdjustPercent
        SupportTo.MinEccentricity = SupportFrom.MinEccentricity
        SupportTo.MinEccentricityY = SupportFrom.MinEccentricityY
        SupportTo.IncludeSecondaryPY = SupportFrom.IncludeSecondaryPY
        SupportTo.AnchorLimit = SupportFrom.AnchorLimit
        SupportTo.IsContinuous = SupportFrom.IsContinuous

        Try
            Dim m As Integer
            Dim mX, mY As Integer
            mY = SupportFrom.IsActive.GetUpperBound(0)
            mX = mY
            Try
                If UseGlobalMaxceeding = True Then mX = Math.Max(SupportTo.IsActive.GetUpperBound(0), mY)
            Catch ex As Exception

            End Try

            ReDim SupportTo.Elevations(mX), SupportTo.AxialForces(mX), SupportTo.Depth(mX), SupportTo.DisplacementsEnd(mX), SupportTo.FxBasic(mX)
            ReDim SupportTo.FxEND(mX)
            ReDim Preserve SupportTo.IsActive(mX)

            ReDim SupportTo.IsFixedatEnd(mX)
            ReDim SupportTo.IsFixedatWall(mX)
            ReDim SupportTo.IsPrestressed(mX)
            ReDim SupportTo.Pall(mX), SupportTo.Pthermal(mX), SupportTo.PallGEO(mX), SupportTo.PallSTR(mX)
            ReDim Preserve SupportTo.Prestress(mX)
            ReDim SupportTo.Pult(mX), SupportTo.PultGEO(mX), SupportTo.PultSTR(mX)
            ReDim SupportTo.ResultsExist(mX)
            ReDim SupportTo.StressCheck(mX)


            ReDim Preserve SupportTo.SubgradeReactions(mY), SupportTo.UtilizationStr(mY), SupportTo.ThermalE(mY), SupportTo.Temperature(mY), SupportTo.PaccidentH(mY), SupportTo.PaccidentY(mY)
            ReDim Preserve SupportTo.TreatSlabAsPlug(mY), SupportTo.AuxValue11(mY), SupportTo.LiveLoads(mX)
            ReDim Preserve SupportFrom.Elevations(mY), SupportFrom.AxialForces(mY), SupportFrom.FxEND(mY), SupportFrom.FxBasic(mY), SupportFrom.Depth(mY), SupportFrom.DisplacementsEnd(mY), SupportFrom.IsActive(mY), SupportFrom.IsFixedatEnd(mY), SupportFrom.IsFixedatWall(mY), SupportFrom.IsPrestressed(mY), SupportFrom.Pall(mY), SupportFrom.Pthermal(mY), SupportFrom.PallGEO(mY), SupportFrom.PallSTR(mY), SupportFrom.Prestress(mY), SupportFrom.Pult(mY), SupportFrom.PultGEO(mY), SupportFrom.PultSTR(mY), SupportFrom.ResultsExist(mY), SupportFrom.StressCheck(mY), SupportFrom.SubgradeReactions(mY), SupportFrom.UtilizationStr(mY), SupportFrom.LiveLoads(mY)
            If CopyNumbers = True Then
                For m = 0 To mY
                    SupportTo.Elevations(m) = SupportFrom.Elevations(m)
                    SupportTo.AxialForces(m) = SupportFrom.AxialForces(m)
                    SupportTo.FxBasic(m) = SupportFrom.FxBasic(m)
                    SupportTo.FxEND(m) = SupportFrom.FxEND(m)
                    SupportTo.IsActive(m) = SupportFrom.IsActive(m)
                    SupportTo.IsFixedatEnd(m) = SupportFrom.IsFixedatEnd(m)
                    SupportTo.IsFixedatWall(m) = SupportFrom.IsFixedatWall(m)
                    SupportTo.IsPrestressed(m) = SupportFrom.IsPrestressed(m)
                    SupportTo.Pall(m) = SupportFrom.Pall(m)
                    SupportTo.Pthermal(m) = SupportFrom.Pthermal(m)
                    SupportTo.PallGEO(m) = SupportFrom.PallGEO(m)
                    SupportTo.PallSTR(m) = SupportFrom.PallSTR(m)
                    SupportTo.Prestress(m) = SupportFrom.Prestress(m)
                    SupportTo.Pult(m) = SupportFrom.Pult(m)
                    SupportTo.PultGEO(m) = SupportFrom.PultGEO(m)
                    SupportTo.PultSTR(m) = SupportFrom.PultSTR(m)
                    SupportTo.ResultsExist(m) = SupportFrom.ResultsExist(m)
                    SupportTo.StressCheck(m) = SupportFrom.StressCheck(m)
                    SupportTo.SubgradeReactions(m) = SupportFrom.SubgradeReactions(m)
                    SupportTo.UtilizationStr(m) = SupportFrom.UtilizationStr(m)
                    SupportTo.LiveLoads(m) = SupportFrom.LiveLoads(m)
                    SupportTo.ThermalE(m) = SupportFrom.ThermalE(m)
                    SupportTo.Temperature(m) = SupportFrom.Temperature(m)
                    SupportTo.PaccidentH(m) = SupportFrom.PaccidentH(m)
                    SupportTo.PaccidentY(m) = SupportFrom.PaccidentY(m)
                    SupportTo.TreatSlabAsPlug(m) = SupportFrom.TreatSlabAsPlug(m)
                Next
            End If
        Catch ex As Exception
        End Try
        SupportTo.MSE_ConnectionStrengthType = SupportFrom.MSE_ConnectionStrengthType
        SupportTo.MSE_ConnectionPercent = SupportFrom.MSE_ConnectionPercent
        SupportTo.MSE_ConnectionStrengthUser = SupportFrom.MSE_ConnectionStrengthUser

        SupportFrom.Footing.Copy(SupportTo.Footing)
    End Sub


End Module
