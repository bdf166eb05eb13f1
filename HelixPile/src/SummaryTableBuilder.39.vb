Partial Module SummaryTableBuilder

    Partial Public Class DesignSection

        Public ExtraData As Object

        Public ActiveWallIndex As Integer

        ''' <summary>
        ''' Set together in PassStructuralCodeSettingsToDS from one code mode: MySteelCode and
        ''' SteelCodeIndex both take the mode's SteelCodeIndex. The two support steel fields take
        ''' the mode's MinLength and MaxLength, which are then used as indexes into
        ''' SteelCodes.CodeRecords.
        ''' </summary>
        Public MySteelCode As Integer
        Public MySupportSteelCodeALL As Integer
        Public MySupportSteelCodeULT As Integer
        Public SteelCodeIndex As Integer
        ''' <summary>
        ''' ConcCodeIndex and both support concrete fields always receive the same value, the mode's
        ''' ConcCodeIndex, so they differ only if changed elsewhere.
        ''' </summary>
        Public ConcCodeIndex As Integer
        Public MySupportConcCodeALL As Integer
        Public MySupportConcCodeULT As Integer
        Public BoringIndex As Integer

        Public UseConventional As Boolean

        ''' <summary>
        ''' Holds the largest of BendingStress, CriticalMoment and the highest pile
        ''' StressCheckMaxSTR seen in the last scan. The Determine methods compare it with a
        ''' BinaryResources threshold to set StageCount to 2 or 1.
        ''' </summary>
        Public MaxDemand As Double

        ''CRITICAL LOADS AND STAGES OF ALL STRUCTURAL CHECK-------------------------------------------
        Public BaseLevel As Double
        ''' <summary>
        ''' Absolute value of the smaller of FxTension and the GetDouble(8) reset value, taken at
        ''' the step that last raised CriticalMoment.
        ''' </summary>
        Public CriticalOverhang As Double
        ''' <summary>
        ''' Running maximum of MyRes.m over every pile and step. Because the test is &gt;=, a tie
        ''' moves the index to the later step: for m = {3, 5, 5}, CriticalMomentIndex ends at 2.
        ''' </summary>
        Public CriticalMoment As Double
        ''' <summary>
        ''' Takes StressCheckGEO at the step whose StressCheckGEOcomp was at least the value held
        ''' here so far. The compared array and the stored array are different members.
        ''' </summary>
        Public BendingStress As Double
        ''' <summary>
        ''' Step index at which BendingStress, CriticalPullGeo and BaseLevel were last updated
        ''' together.
        ''' </summary>
        Public CriticalShearIndex As Integer
        Public CriticalMomentIndex As Integer
        Public DisplacementX As Double
        Public CutLevel As Double

        'Copies the stage methods of source into target
        Public Sub CopyStage_Methods(ByRef source As StageListHelpers.StageSettings, ByRef target As StageListHelpers.StageSettings, ByRef copySoilCodes As Boolean, ByRef copyPressures As Boolean, ByRef reserved As Boolean)

            ' A missing target GeneralInfo is created from CountryLookup.GeneralInfo() first. It
            ' is then filled through CopyTo rather than replaced by the source's reference.
            If target.GeneralInfo Is Nothing Then target.GeneralInfo = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(CountryLookup.GeneralInfo())
            source.GeneralInfo.CopyTo(target.GeneralInfo)
            ' Missing wave settings on either side, and missing flood settings on the source, are
            ' created before Clone is called. As a side effect, the source may gain default
            ' settings objects.
            If target.WaveSettings Is Nothing Then target.WaveSettings = New WaveAnalysisModule.WaveAnalysisSettings
            If source.WaveSettings Is Nothing Then source.WaveSettings = New WaveAnalysisModule.WaveAnalysisSettings
            If (source.FloodSettings Is Nothing) Then source.FloodSettings = New DebrisLoadModule.FloodAnalysisSettings
            ' The target's flood and wave settings are replaced with the objects returned by Clone
            ' on the source's settings, not with the source references.
            target.FloodSettings = source.FloodSettings.Clone
            target.WaveSettings = source.WaveSettings.Clone

            ' Each plain setting is assigned one by one. A StageSettings member that is not listed
            ' here keeps the target's previous value after a copy.
            target.LoadTestIndex = source.LoadTestIndex
            target.IncludeInReport = source.IncludeInReport
            target.Calculate_BasalFS = source.Calculate_BasalFS
            target.Clough_Calculate = source.Clough_Calculate
            target.Converge = source.Converge
            target.Drive_Custom = source.Drive_Custom
            target.Drive_ForceKaBelowSubgrade = source.Drive_ForceKaBelowSubgrade
            target.Drive_Ka = source.Drive_Ka
            target.Drive_Ka_Htri = source.Drive_Ka_Htri
            target.Drive_Ka_HtriBot = source.Drive_Ka_HtriBot
            target.Drive_Ka_Mult = source.Drive_Ka_Mult
            target.Drive_KaTrapezoid = source.Drive_KaTrapezoid
            target.Drive_Ko = source.Drive_Ko
            target.Drive_Peck = source.Drive_Peck
            target.Drive_TwoStep_Rect = source.Drive_TwoStep_Rect
            target.Drive_TwoStep_RM1 = source.Drive_TwoStep_RM1
            target.Drive_TwoStep_RM2 = source.Drive_TwoStep_RM2
            target.Drive_Zero_BelowSubgrade = source.Drive_Zero_BelowSubgrade
            target.mClay = source.mClay
            target.Drive_FHWA = source.Drive_FHWA
            target.FixedEarth = source.FixedEarth
            target.FreeEarth = source.FreeEarth
            target.FS_STR_Wall = source.FS_STR_Wall
            target.Multi_Auto = source.Multi_Auto
            target.Multi_DistributeF = source.Multi_DistributeF
            target.Multi_Fixed = source.Multi_Fixed
            target.Mutli_PreviousDx = source.Mutli_PreviousDx
            target.Resist_Ko = source.Resist_Ko
            target.Resist_Ko_Custom = source.Resist_Ko_Custom
            target.Resist_Ko_M = source.Resist_Ko_M
            target.Resist_Kp = source.Resist_Kp
            target.Resist_KpDIV = source.Resist_KpDIV
            target.Resist_KpMult = source.Resist_KpMult
            target.Stage_Duration = source.Stage_Duration
            target.Stage_EndDate = source.Stage_EndDate
            target.Stage_Overlap = source.Stage_Overlap
            target.Stage_StartDate = source.Stage_StartDate
            target.UndrainedAnalysis = source.UndrainedAnalysis
            target.Use_FS_Embed = source.Use_FS_Embed
            target.Use_FS_PAS = source.Use_FS_PAS
            target.Use_FS_ROT = source.Use_FS_ROT
            target.UseConventional = source.UseConventional
            target.UseFE = source.UseFE
            target.UseSprings = source.UseSprings
            target.UseWallAxial = source.UseWallAxial
            target.UseWallFRA = source.UseWallFRA
            target.UseWallFRP = source.UseWallFRP
            target.UseWallFS = source.UseWallFS
            target.UseWallKaC = source.UseWallKaC
            target.UseWallKpC = source.UseWallKpC
            target.Resist_UseCaquot = source.Resist_UseCaquot
            target.Resist_CaquotEquation = source.Resist_CaquotEquation
            target.Clough_Factors = source.Clough_Factors
            target.STRIP_BETA = source.STRIP_BETA
            target.Use_Zcut = source.Use_Zcut
            target.Zcut = source.Zcut
            target.UseSimpleSpanMoments = source.UseSimpleSpanMoments
            ' With copySoilCodes, the soil-code selection is copied and MultCode is rebuilt from
            ' clones of the source entries after clearing the target list. If enumerating or
            ' cloning throws, the entries added so far stay. When none were added, one enabled
            ' default entry is added, so the list is not left empty by a failed copy.
            If copySoilCodes Then
                target.SoilCode_Case = source.SoilCode_Case
                target.SoilCode_Index = source.SoilCode_Index
                target.SoilCode_Use = source.SoilCode_Use
                target.UseMultipleCodes = source.UseMultipleCodes
                target.MultCode.Clear()
                Try
                    Dim lastCode As Integer = source.MultCode.Count - 1
                    For Each cp As StageListHelpers.SoilCodeEntry In source.MultCode
                        target.MultCode.Add(cp.Clone)
                    Next
                Catch ex As Exception
                    Dim lastColumn As Integer = SoilCodeDefaults.ColumnList.Count - 1
                    If target.MultCode.Count = 0 Then
                        target.MultCode.Add(New StageListHelpers.SoilCodeEntry With {.Enabled = True})
                    End If
                End Try
            Else
                ' Without copySoilCodes, the target's own soil-code fields are left as they were.
                ' The only guarantee is that MultCode holds at least one entry, a disabled default
                ' when it was empty. Any exception here is swallowed.
                Try
                    Dim lastColumn As Integer = SoilCodeDefaults.ColumnList.Count - 1
                    If target.MultCode.Count = 0 Then
                        target.MultCode.Add(New StageListHelpers.SoilCodeEntry With {.Enabled = False})
                    End If
                Catch ex As Exception

                End Try

            End If
            target.mElasticLoads = source.mElasticLoads
            target.Resist_UseLancellotta = source.Resist_UseLancellotta

            'EARTHQUAKE
            target.EQ_ax = source.EQ_ax
            target.EQ_az = source.EQ_az
            target.EQ_UseCodeAx = source.EQ_UseCodeAx
            target.EQ_CodeIndex = source.EQ_CodeIndex
            target.EQ_Hexc = source.EQ_Hexc
            target.EQ_Method = source.EQ_Method
            target.EQ_Use = source.EQ_Use
            target.EQ_B = source.EQ_B
            target.EQ_kFlag = source.EQ_kFlag
            target.EQ_Ru = source.EQ_Ru
            target.EQ_Ubot = source.EQ_Ubot
            target.EQ_Utop = source.EQ_Utop
            target.EQ_Zbot = source.EQ_Zbot
            target.EQ_Ztop = source.EQ_Ztop
            target.EQ_aHbase = source.EQ_aHbase
            target.EQ_aMax = source.EQ_aMax
            target.EQ_DXallowDes = source.EQ_DXallowDes
            target.EQ_Gamma = source.EQ_Gamma
            target.EQ_R = source.EQ_R
            target.EQ_kH = source.EQ_kH
            target.EQ_Kv_DH = source.EQ_Kv_DH
            target.EQ_S = source.EQ_S
            target.EQ_St = source.EQ_St
            target.EQ_Tc = source.EQ_Tc
            target.EQ_vMax = source.EQ_vMax
            target.EQ_VmaxByAmax = source.EQ_VmaxByAmax
            target.EQ_ZS = source.EQ_ZS
            target.EQ_Fo = source.EQ_Fo
            target.EQ_UseCodeAx = source.EQ_UseCodeAx
            target.EQ_SoilType = source.EQ_SoilType
            target.EQ_WallIsRigid = source.EQ_WallIsRigid
            target.EQ_Rmethod = source.EQ_Rmethod
            target.EQ_ITA_alpha = source.EQ_ITA_alpha
            target.EQ_ITA_beta = source.EQ_ITA_beta
            target.EQ_ITA_Us = source.EQ_ITA_Us
            target.EQ_UseWallInertia = source.EQ_UseWallInertia
            target.EQ_UseCustomHwall = source.EQ_UseCustomHwall
            target.EQ_Hwall = source.EQ_Hwall
            target.UseNetWaterForceMethod = source.UseNetWaterForceMethod
            target.Use50PerCentLimitStiffProfiles = source.Use50PerCentLimitStiffProfiles

            target.EQ_HydroDynamic_UsePressures = source.EQ_HydroDynamic_UsePressures
            target.EQ_UseCustomTrapezoid = source.EQ_UseCustomTrapezoid
            target.EQ_TrapTopPercent = source.EQ_TrapTopPercent
            target.EQ_IgnoreFreeWaterHydrodynamic = source.EQ_IgnoreFreeWaterHydrodynamic
            target.EQ_UseAutoActiveSearchFX_EQ = source.EQ_UseAutoActiveSearchFX_EQ
            target.EQ_MO_TO_ROCK = source.EQ_MO_TO_ROCK
            target.UseNetWaterForceMethod = source.UseNetWaterForceMethod
            target.Use50PerCentLimitStiffProfiles = source.Use50PerCentLimitStiffProfiles
            target.MononobeFormulation = source.MononobeFormulation

            'TIEBACKS
            target.Use_UserTiebackGEOFS = source.Use_UserTiebackGEOFS
            target.FS_TiebackGEO = source.FS_TiebackGEO
            target.Use_UserTiebackSTRFS = source.Use_UserTiebackSTRFS
            target.FS_TiebackSTR = source.FS_TiebackSTR

            target.PassiveMaxPressure = source.PassiveMaxPressure
            target.UseMaxPassivePressure = source.UseMaxPassivePressure
            target.UseElasticityRigidityEquations = source.UseElasticityRigidityEquations

            target.PARATIE_UseConventionalFS = source.PARATIE_UseConventionalFS
            target.UseLongTermConditions = source.UseLongTermConditions
            target.UseWedgeOptimization = source.UseWedgeOptimization

            target.fj = source.fj
            target.fk = source.fk
            target.fe = source.fe
            target.fd = source.fd
            target.fg = source.fg
            target.ff = source.ff
            target.fi = source.fi
            target.fh = source.fh
            target.UseDifferentCenterWaterEL = source.UseDifferentCenterWaterEL
            target.OptionStoreIntermediateSlopes = source.OptionStoreIntermediateSlopes
            target.IncludeWallFrictionForClays = source.IncludeWallFrictionForClays
            target.SlopeCharacterize = source.SlopeCharacterize
            target.FSslopeMinSuggested = source.FSslopeMinSuggested
            target.Calculate_AxialGEO = source.Calculate_AxialGEO

            ' UPRESSL is only replaced when copyPressures is set; otherwise the target keeps its
            ' own pressures. The reserved argument is not read in this method.
            If copyPressures Then
                target.UPRESSL = source.UPRESSL.Clone
            End If
        End Sub

        ''' <summary>
        ''' For each stage, pins the first LeftSurface point to ProjectInfo.Left and the last point
        ''' to ProjectInfo.Right. Interior points and all Y values are untouched. Every stage must
        ''' have a non-empty LeftSurface array.
        ''' </summary>
        Public Sub ResetLeftRightLimits()
            For m As Integer = 0 To Stages.Count - 1
                Stages(m).LeftSurface(0).X = ProjectInfo.Left
                Stages(m).LeftSurface(Stages(m).LeftSurface.GetUpperBound(0)).X = ProjectInfo.Right
            Next
        End Sub

        ''' <summary>
        ''' Makes stage names distinct by comparing each stage i, from the last down to 1, with
        ''' every earlier stage j. On a match, the earlier stage is renamed. For names A, A, A: i=2
        ''' turns stages 1 and 0 into A_; then i=1 sees A_ twice and turns stage 0 into A__, giving
        ''' A__, A_, A. Only models with more than one stage are examined.
        ''' </summary>
        Public Sub ExamineStageNames()
            Dim i As Int32, j As Int32, m As Int32
            m = Me.Stages.Count - 1
            If m > 0 Then 'MODEL IS IN STAGE ANALYSIS AND THERE IS MORE THAN 1 STAGE
                Dim st As String = ""
                Dim sp As String = ""
                ' The prefixes are empty unless UnitConversions.StageCount is 1. With empty
                ' prefixes, the special branch only matches a stage whose name is exactly the
                ' number i, and renames it to the number j.
                If UnitConversions.StageCount = 1 Then
                    st = "sig'"
                    sp = "sig'"
                End If
                For i = m To 1 Step -1
                    For j = i - 1 To 0 Step -1
                        If Me.Stages(i).Name = Me.Stages(j).Name Then
                            If Me.Stages(j).Name.ToUpper = st & i Then
                                Me.Stages(j).Name = sp & j
                            Else
                                Me.Stages(j).Name = Me.Stages(j).Name & "_"
                            End If
                        End If
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Stage range is only the current stage, unless STG equals BinaryResources.GetInt(17);
        ''' then it is every stage. The loops treat GetNumberOfStages() as an inclusive last index.
        ''' </summary>
        Public Sub AnalisysCodeSelection(ByVal SoilCode_Index As Integer, ByVal SoilCode_Case As Integer, ByVal STG As Integer, ByVal OverrideSoilCodeUseValue As Boolean, ByVal UseMultipleCodes As Boolean)
            Dim i As Integer
            Dim firstStage As Integer = Me.CurrentStage
            Dim lastStage As Integer = firstStage
            If STG = BinaryResources.GetInt(17) Then
                firstStage = 0
                lastStage = GetNumberOfStages()
            End If
            Try
                ' UseMultipleCodes is written to every stage, and switching it on clears
                ' SoilCode_Use everywhere. The next loop then sets SoilCode_Use again for the
                ' chosen range, so inside that range the override value wins.
                For i = 0 To GetNumberOfStages()
                    Stages(i).UseMultipleCodes = UseMultipleCodes
                    If UseMultipleCodes Then
                        Stages(i).SoilCode_Use = False
                    End If
                Next
                For i = firstStage To lastStage
                    Stages(i).SoilCode_Use = OverrideSoilCodeUseValue
                    ' Index and case are only written when the override is on. Otherwise the
                    ' stages keep their old selection, merely disabled. A failure part way through
                    ' is swallowed, leaving earlier stages already updated.
                    If OverrideSoilCodeUseValue Then
                        Stages(i).SoilCode_Index = SoilCode_Index
                        Stages(i).SoilCode_Case = SoilCode_Case
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Resets the critical fields, then scans every pile in Anchors3 and every step up to
        ''' IsActive's upper bound, whether or not the step is active. Each MyRes array read here
        ''' must be at least that long. Moment and stress maxima are tracked separately, and each
        ''' records the companion values from the same step, so the critical moment and critical
        ''' stress can come from different piles or steps.
        ''' </summary>
        Public Sub DetermineCriticalLoadsAndStages()
            Dim maxRatio As Double = BinaryResources.GetDouble(8)
            Me.BaseLevel = BinaryResources.GetDouble(8)
            Me.CriticalPullGeo = BinaryResources.GetDouble(8)
            Me.CriticalOverhang = BinaryResources.GetDouble(8)
            Me.CriticalUplift = BinaryResources.GetDouble(8)
            Me.BendingStress = BinaryResources.GetDouble(8)
            Me.CriticalMoment = BinaryResources.GetDouble(8)
            maxRatio = BinaryResources.GetDouble(8)
            Me.CriticalShearIndex = 0
            Me.CriticalMomentIndex = 0
            Me.DisplacementX = BinaryResources.GetDouble(3)
            Me.CutLevel = BinaryResources.GetDouble(8)
            Me.MaxDemand = BinaryResources.GetDouble(8)
            For Each renderer As MOD_PileClass.Pile In Me.Anchors3
                For i As Integer = 0 To renderer.MyPile.IsActive.GetUpperBound(0)
                    If renderer.MyRes.m(i) >= Me.CriticalMoment Then
                        Me.CriticalMomentIndex = i
                        Me.CriticalMoment = renderer.MyRes.m(i)
                        Me.CriticalUplift = renderer.MyRes.PallGEOtension(i)
                        Me.CriticalOverhang = Math.Abs(Math.Min(renderer.MyRes.FxTension(i), BinaryResources.GetDouble(8)))
                    End If
                    If renderer.MyRes.StressCheckGEOcomp(i) >= Me.BendingStress Then
                        Me.CriticalShearIndex = i
                        Me.BendingStress = renderer.MyRes.StressCheckGEO(i)
                        Me.CriticalPullGeo = renderer.MyRes.PallGEO(i)
                        Me.BaseLevel = renderer.MyRes.Fx(i)
                    End If
                    ' StressCheckMaxSTR is a per-pile value, so it is the same for every i of one
                    ' pile. It reflects whatever DetermineCriticalStructuralCheck accumulated
                    ' before this call.
                    maxRatio = Math.Max(maxRatio, renderer.MyRes.StressCheckMaxSTR)
                Next
            Next
            Me.MaxDemand = Math.Max(Me.BendingStress, Me.CriticalMoment)
            Me.MaxDemand = Math.Max(Me.MaxDemand, maxRatio)
            ' StageCount becomes 2 when the combined demand reaches the GetDouble(9) threshold,
            ' including equality; otherwise it becomes 1.
            If Me.MaxDemand >= BinaryResources.GetDouble(9) Then
                Me.StageCount = 2
            Else
                Me.StageCount = 1
            End If
        End Sub

        ''' <summary>
        ''' Same scan as DetermineCriticalLoadsAndStages, but over the piles of each footing. When
        ''' CriticalMoments is False, the critical fields are not reset, so maxima from an earlier
        ''' call carry over and can only grow. maxRatio, ActiveStage, ActiveStage2, DisplacementX
        ''' and CutLevel are reset on every call. CalculatePileCapSummary runs last, after all
        ''' fields are set.
        ''' </summary>
        Public Sub DetermineCriticalLoadsAndStagesFootings(ByVal CriticalMoments As Boolean)
            Dim maxRatio As Double = BinaryResources.GetDouble(8)
            If CriticalMoments Then
                Me.BaseLevel = BinaryResources.GetDouble(8)
                Me.CriticalPullGeo = BinaryResources.GetDouble(8)
                Me.CriticalOverhang = BinaryResources.GetDouble(8)
                Me.CriticalUplift = BinaryResources.GetDouble(8)
                Me.BendingStress = BinaryResources.GetDouble(8)
                Me.CriticalMoment = BinaryResources.GetDouble(8)
                maxRatio = BinaryResources.GetDouble(8)
                Me.CriticalShearIndex = 0
                Me.CriticalMomentIndex = 0
                Me.MaxDemand = BinaryResources.GetDouble(8)
            End If
            ' ActiveStage and ActiveStage2 are reused here to hold the footing index and the pile
            ' index within that footing. They stay -1 if the combined demand never rises above
            ' zero.
            Me.ActiveStage = -1
            Me.ActiveStage2 = -1
            Me.DisplacementX = BinaryResources.GetDouble(3)
            Me.CutLevel = BinaryResources.GetDouble(8)
            ' maxValue starts at the Double default of 0 and is local, so the footing and pile
            ' choice starts fresh on every call.
            Dim maxValue As Double
            Dim footingIndex As Integer = -1
            Dim footing As FootingModule.Footing
            Dim pileIndex As Integer
            For Each footing In Footings
                footingIndex += 1
                pileIndex = -1
                For Each footingPile As FootingModule.FootingPile In footing.Piles
                    pileIndex += 1
                    Dim renderer As MOD_PileClass.Pile = footingPile.Element
                    For i As Integer = 0 To renderer.MyPile.IsActive.GetUpperBound(0)
                        If renderer.MyRes.m(i) >= Me.CriticalMoment Then
                            Me.CriticalMomentIndex = i
                            Me.CriticalMoment = renderer.MyRes.m(i)
                            Me.CriticalUplift = renderer.MyRes.PallGEOtension(i)
                            Me.CriticalOverhang = Math.Abs(Math.Min(renderer.MyRes.FxTension(i), BinaryResources.GetDouble(8)))
                        End If
                        If renderer.MyRes.StressCheckGEOcomp(i) >= Me.BendingStress Then
                            Me.CriticalShearIndex = i
                            Me.BendingStress = renderer.MyRes.StressCheckGEO(i)
                            Me.CriticalPullGeo = renderer.MyRes.PallGEO(i)
                            Me.BaseLevel = renderer.MyRes.Fx(i)
                        End If
                        maxRatio = Math.Max(maxRatio, renderer.MyRes.StressCheckMaxSTR)
                        ' The combined value uses the running maxima, so it only rises when this
                        ' pile raises one of them. With a strict >, the first position reaching a
                        ' value wins. For example, 0.8 at footing 0 pile 0 followed by 1.1 at
                        ' footing 1 pile 2 gives ActiveStage 1 and ActiveStage2 2; a later 1.1
                        ' does not move them.
                        If Math.Max(Math.Max(Me.CriticalMoment, Me.BendingStress), maxRatio) > maxValue Then
                            maxValue = Math.Max(Math.Max(Me.CriticalMoment, Me.BendingStress), maxRatio)
                            Me.ActiveStage = footingIndex
                            Me.ActiveStage2 = pileIndex
                        End If
                    Next
                Next
            Next
            Me.MaxDemand = Math.Max(Me.BendingStress, Me.CriticalMoment)
            Me.MaxDemand = Math.Max(Me.MaxDemand, maxRatio)
            If Me.MaxDemand >= BinaryResources.GetDouble(9) Then
                Me.StageCount = 2
            Else
                Me.StageCount = 1
            End If
            CalculatePileCapSummary()
        End Sub

        ''' <summary>
        ''' For one step index, raises each active pile's StressCheckMaxSTR to that step's
        ''' StressCheckSTR when larger. Called once per step, it leaves each pile's maximum over the
        ''' steps for the Determine methods to read. It never lowers the stored value, so a higher
        ''' value from earlier calls stays. The index argument is not modified.
        ''' </summary>
        Public Sub DetermineCriticalStructuralCheck(ByRef index As Int32)
            For i As Integer = 0 To Me.Anchors3.Count - 1
                If Me.Anchors3(i).MyPile.IsActive(index) Then
                    Me.Anchors3(i).MyRes.StressCheckMaxSTR = Math.Max(Me.Anchors3(i).MyRes.StressCheckMaxSTR, Me.Anchors3(i).MyRes.StressCheckSTR(index))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reads code mode ii from SoilCodeDefaults.CodeModes and stores its code indexes on this
        ''' section, then derives the geotechnical, tieback, wall and anchor factors. When Propagate
        ''' is set, it writes those factors into every stage and every slot of DS. ii must be a
        ''' valid mode index.
        ''' </summary>
        Public Sub PassStructuralCodeSettingsToDS(ByRef ii As Integer, ByRef Propagate As Boolean, ByRef FSforceArcIndex As Integer, ByRef DS As CountryLookup.ProjectModel)
            Dim ConcCase As Integer, SteelCase As Integer, FS_STR_CASE_ALL As Integer, FS_STR_CASE_ULT As Integer
            Dim FS_STR_ULT As Double, FS_GEO As Double
            Dim FS_STR_SUB As Double = BinaryResources.GetDouble(111)
            Dim FS_STR_SUBANC As Double = BinaryResources.GetDouble(111)
            Dim FS_STR_WALL As Double = BinaryResources.GetDouble(475)
            Dim FS_STR_ANC As Double = BinaryResources.GetDouble(17)

            ConcCase = SoilCodeDefaults.CodeModes(ii).ConcCodeIndex
            FS_STR_CASE_ALL = SoilCodeDefaults.CodeModes(ii).MinLength
            FS_STR_CASE_ULT = SoilCodeDefaults.CodeModes(ii).MaxLength
            FS_STR_ULT = SoilCodeDefaults.CodeModes(ii).FS_ULT
            ' The allowable steel value starts as the yield of the SteelCodes record chosen by the
            ' mode's MinLength index.
            FS_STR_SUB = SteelCodes.CodeRecords(FS_STR_CASE_ALL).Yield
            SteelCase = SoilCodeDefaults.CodeModes(ii).SteelCodeIndex
            FS_GEO = SoilCodeDefaults.CodeModes(ii).FsGeo
            FS_STR_WALL = SoilCodeDefaults.CodeModes(ii).ModeValueK

            ConcCodeIndex = ConcCase
            MySupportConcCodeALL = ConcCase
            MySupportConcCodeULT = ConcCase
            MySteelCode = SteelCase
            SteelCodeIndex = SteelCase
            MySupportSteelCodeALL = FS_STR_CASE_ALL
            MySupportSteelCodeULT = FS_STR_CASE_ULT

            ''UPDATE TIEBACK CODE
            FS_STR_SUB = SteelCodes.CodeRecords(FS_STR_CASE_ALL).Yield
            ' MySupportSteelCodeALL was just set to FS_STR_CASE_ALL, so both values start from the
            ' same yield. An Active mode replaces them with its own FS_TiebackSTR and ModeValueT.
            FS_STR_SUBANC = SteelCodes.CodeRecords(MySupportSteelCodeALL).Yield
            If SoilCodeDefaults.CodeModes(ii).Active Then
                FS_STR_SUB = SoilCodeDefaults.CodeModes(ii).FS_TiebackSTR
                FS_STR_SUBANC = SoilCodeDefaults.CodeModes(ii).ModeValueT
            End If
            ' The anchor factor is FS_STR_SUB scaled by GetDouble(247). It is never allowed below
            ' the GetDouble(17) floor.
            FS_STR_ANC = Math.Max(BinaryResources.GetDouble(247) * FS_STR_SUB, BinaryResources.GetDouble(17))

            Dim k As Integer, idx As Integer, codeIndex As Integer, caseIndex As Integer
            ' Hollow modes take FS_GEO from ModeValuesO rather than FsGeo. A non-negative
            ' FSforceArcIndex is reused without asking. Otherwise the user picks from one choice
            ' per value, each rounded to 3 decimals, cut to a fixed length and followed by its
            ' label. A negative pick becomes 0.
            If SoilCodeDefaults.CodeModes(ii).Hollow Then
                If FSforceArcIndex >= 0 Then
                    idx = FSforceArcIndex
                Else
                    Dim FormLabel As String
                    Dim choices() As String
                    Dim FormTitle As String = TextDecoder.Decode("", 57481)
                    FormLabel = TextDecoder.Decode("", 63434)
                    idx = SoilCodeDefaults.CodeModes(ii).ModeValuesO.GetUpperBound(0)
                    ReDim choices(idx)
                    For k = 0 To idx
                        choices(k) = TextDecoder.Decode("", 58245) & CStr(Math.Round(SoilCodeDefaults.CodeModes(ii).ModeValuesO(k), 3)) & TextDecoder.Decode("", 59697)
                        choices(k) = choices(k).Substring(0, BinaryResources.GetInt(26))
                        choices(k) = choices(k) & TextDecoder.Decode("", 61419) & SoilCodeDefaults.CodeModes(ii).Labels(k)
                    Next
                    idx = Math.Max(New HelixPile.FRM_OptimizeSlabsSelect(choices, FormTitle, FormLabel).MyVAL, 0)
                    ' The pick is written back through the ByRef argument, so a caller passing the
                    ' same variable for later sections asks only once.
                    FSforceArcIndex = idx
                End If
                FS_GEO = SoilCodeDefaults.CodeModes(ii).ModeValuesO(idx)
            End If

            ' Every stage is switched to user tieback and wall factors. Stages whose selected
            ' soil-code case has UseWallFS get FS_STR_ULT for the wall instead of the mode's
            ' ModeValueK.
            If Propagate Then
                Dim StrSubLimit As Double
                Try
                    idx = Stages.Count - 1
                    For k = 0 To idx
                        Stages(k).Use_UserTiebackGEOFS = True
                        Stages(k).FS_TiebackGEO = FS_GEO
                        Stages(k).FS_TiebackSTR = FS_STR_SUBANC
                        Stages(k).UseWallFS = True
                        Stages(k).FS_STR_Wall = FS_STR_WALL
                        If Stages(k).SoilCode_Use Then
                            codeIndex = Stages(k).SoilCode_Index
                            caseIndex = Stages(k).SoilCode_Case
                            If SoilCodeDefaults.Columns(codeIndex).Cases(caseIndex).UseWallFS Then
                                Stages(k).FS_STR_Wall = FS_STR_ULT
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try

                ' The yield limit is GetDouble(99), scaled by the ratio of the E values of
                ' material-table entry 0 and the entry for the current unit system. With
                ' UnitSystem 1, both entries are index 0, so the ratio is 1 and the limit is
                ' unchanged.
                StrSubLimit = BinaryResources.GetDouble(99)
                StrSubLimit *= UnitConversions.MaterialTable(0).E / UnitConversions.MaterialTable(ProjectInfo.UnitSystem - 1).E
                Try
                    For k = 0 To DS.Slots.GetUpperBound(0)
                        DS.Slots(k).GeoSafetyFactor = FS_GEO
                        DS.Slots(k).AllSTR = FS_STR_SUB
                        ' Slots whose YieldStrength is above the limit get FS_STR_SUBANC; the rest
                        ' keep FS_STR_SUB.
                        If DS.Slots(k).YieldStrength > StrSubLimit Then
                            DS.Slots(k).AllSTR = FS_STR_SUBANC
                        End If
                        ' Fmax and Fall both come from TiebackFmax, given the ULT steel code's
                        ' yield and FS_STR_SUB respectively, and both are rounded to two decimals.
                        DS.Slots(k).Fmax = Math.Round(DS.Slots(k).TiebackFmax(ProjectInfo, SteelCodes.CodeRecords(MySupportSteelCodeULT).Yield), 2)
                        DS.Slots(k).Fall = Math.Round(DS.Slots(k).TiebackFmax(ProjectInfo, FS_STR_SUB), 2)
                    Next
                Catch ex As Exception
                End Try

                ' Each of the three propagation blocks has its own Try, so a failure in the slot
                ' loop does not stop the stages' MyTB values from being written.
                Try
                    For k = 0 To Stages.Count - 1
                        Stages(k).GeneralInfo.MyTB.GeoSafetyFactor = FS_GEO
                        Stages(k).GeneralInfo.MyTB.AllSTR = FS_STR_ANC
                    Next
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Creates one linked design section per case of soil-code column Min_IndexCase. A section
        ''' that is itself linked shows a message and then throws. Its own Catch absorbs that throw,
        ''' so the method returns without adding anything.
        ''' </summary>
        Public Sub GenerateAllSoilCodeCases(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef index As Integer, ByRef Min_IndexCase As Integer)
            Dim i As Integer, newIndex As Integer
            Dim originalIndex As Integer = index
            Try
                If DS(index).LinkToDesignSection Then
                    MsgBox((TextDecoder.Decode("", 60539) & CStr(DS(index).LinkIndex) & TextDecoder.Decode("", 60319) & DS(DS(index).LinkIndex).Name & TextDecoder.Decode("", 61808)) & TextDecoder.Decode("", 59240), MsgBoxStyle.OkOnly, TextDecoder.Decode("", 57770))
                    Throw New Exception
                End If

                For i = 0 To SoilCodeDefaults.Columns(Min_IndexCase).Cases.Count - 1
                    ' The new section is expected at index+1+i, which assumes ADD_DesignSection
                    ' appends directly after the sections added in earlier passes.
                    newIndex = index + 1 + i
                    ADD_DesignSection(DS, index, True)
                    ' ADD_DesignSection takes index ByRef, so index is restored before it is used
                    ' again.
                    index = originalIndex
                    ' Applies case i to every stage of this instance with the override on and
                    ' multiple codes off.
                    AnalisysCodeSelection(Min_IndexCase, i, BinaryResources.GetInt(17), True, False)
                    index = originalIndex
                    ' The name joins the original index, the column name and the case name with
                    ' the same separator text. The new section is marked as linked to the original
                    ' index.
                    DS(newIndex).Name = CStr(index) & TextDecoder.Decode("", 59370) & SoilCodeDefaults.Columns(Min_IndexCase).Name & TextDecoder.Decode("", 59370) & SoilCodeDefaults.Columns(Min_IndexCase).Cases(i).Name
                    DS(newIndex).BoringIndex = DS(newIndex).BoringIndex
                    DS(newIndex).LinkToDesignSection = True
                    DS(newIndex).LinkIndex = index
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Returns True as soon as any stage of any wall has fb set, and False when none does.
        ''' Walls are scanned from 0 to GetNumberOfWalls() inclusive.
        ''' </summary>
        Public Function Check_If_A_Wall_Is_Active_OneDS() As Boolean
            For i As Int32 = 0 To GetNumberOfWalls()
                For n As Int32 = 0 To Me.Walls(i).Stages.Count - 1
                    If Me.Walls(i).Stages(n).fb Then Return True
                Next
            Next
            Return False
        End Function

    End Class

End Module
