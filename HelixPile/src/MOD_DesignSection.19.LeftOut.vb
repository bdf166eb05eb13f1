' Stage settings for a design section are copied, tidied and checked here, design codes are
' applied across its stages and tiebacks, and pile results are scanned to find the governing case.
' The code shares the Stages array, the Supports and Footings collections and the SoilCodeDefaults
' tables. DetermineCriticalStructuralCheck only ever raises each support's StressCheckMaxSTR. The
' two critical-load scans read that value and then write the section-wide maxima and
' CalculationState. GenerateAllSoilCodeCases adds one linked section per code case through
' ADD_DesignSection, and applies each case to the stages with AnalisysCodeSelection.
Partial Module MOD_DesignSection

    Partial Public Class DesignSection

        ''' <summary>
        ''' Copies the analysis options of stage ST1 into stage ST2. Scalar options are assigned one
        ''' by one. Soil-code options and custom pressures are copied only when their flags are set.
        ''' ST1 can also change: it is given empty wave and flood settings if it has none, so that
        ''' Clone can be called on them.
        ''' </summary>
        Public Sub CopyStage_Methods(ByRef ST1 As StageListHelpers.StageSettings, ByRef ST2 As StageListHelpers.StageSettings, ByRef CopySoilCodeOptionsB As Boolean, ByRef CopyCustomPressuresB As Boolean, ByRef CopyCustomSlopeSurfaces As Boolean)
            ' ST2 needs a GeneralInfo built from the project defaults before CopyTo can write into
            ' it.
            If ST2.GeneralInfo Is Nothing Then
                ST2.GeneralInfo = New Helical_Analysis_Settings(MOD_3D_Project.GeneralInfo())
            End If
            ST1.GeneralInfo.CopyTo(ST2.GeneralInfo, CountryLookup.GeneralInfo())

            If ST2.WaveSettings Is Nothing Then ST2.WaveSettings = New WaveAnalysisModule.WaveAnalysisSettings
            If ST1.WaveSettings Is Nothing Then ST1.WaveSettings = New WaveAnalysisModule.WaveAnalysisSettings
            If ST1.FloodSettings Is Nothing Then ST1.FloodSettings = New DebrisLoadModule.FloodAnalysisSettings
            ' Cloning gives ST2 its own flood and wave settings objects, so editing one stage's
            ' settings does not go through the other stage's reference.
            ST2.FloodSettings = ST1.FloodSettings.Clone
            ST2.WaveSettings = ST1.WaveSettings.Clone

            ST2.LoadTestIndex = ST1.LoadTestIndex
            ST2.IncludeInReport = ST1.IncludeInReport
            ST2.Calculate_BasalFS = ST1.Calculate_BasalFS
            ST2.Clough_Calculate = ST1.Clough_Calculate
            ST2.Converge = ST1.Converge
            ST2.Drive_Custom = ST1.Drive_Custom
            ST2.Drive_ForceKaBelowSubgrade = ST1.Drive_ForceKaBelowSubgrade
            ST2.Drive_Ka = ST1.Drive_Ka
            ST2.Drive_Ka_Htri = ST1.Drive_Ka_Htri
            ST2.Drive_Ka_HtriBot = ST1.Drive_Ka_HtriBot
            ST2.Drive_Ka_Mult = ST1.Drive_Ka_Mult
            ST2.Drive_KaTrapezoid = ST1.Drive_KaTrapezoid
            ST2.Drive_Ko = ST1.Drive_Ko
            ST2.Drive_Peck = ST1.Drive_Peck
            ST2.Drive_TwoStep_Rect = ST1.Drive_TwoStep_Rect
            ST2.Drive_TwoStep_RM1 = ST1.Drive_TwoStep_RM1
            ST2.Drive_TwoStep_RM2 = ST1.Drive_TwoStep_RM2
            ST2.Drive_Zero_BelowSubgrade = ST1.Drive_Zero_BelowSubgrade
            ST2.mClay = ST1.mClay
            ST2.Drive_FHWA = ST1.Drive_FHWA
            ST2.FixedEarth = ST1.FixedEarth
            ST2.FreeEarth = ST1.FreeEarth
            ST2.FS_STR_Wall = ST1.FS_STR_Wall
            ST2.Multi_Auto = ST1.Multi_Auto
            ST2.Multi_DistributeF = ST1.Multi_DistributeF
            ST2.Multi_Fixed = ST1.Multi_Fixed
            ST2.Mutli_PreviousDx = ST1.Mutli_PreviousDx
            ST2.Resist_Ko = ST1.Resist_Ko
            ST2.Resist_Ko_Custom = ST1.Resist_Ko_Custom
            ST2.Resist_Ko_M = ST1.Resist_Ko_M
            ST2.Resist_Kp = ST1.Resist_Kp
            ST2.Resist_KpDIV = ST1.Resist_KpDIV
            ST2.Resist_KpMult = ST1.Resist_KpMult
            ST2.Stage_Duration = ST1.Stage_Duration
            ST2.Stage_EndDate = ST1.Stage_EndDate
            ST2.Stage_Overlap = ST1.Stage_Overlap
            ST2.Stage_StartDate = ST1.Stage_StartDate
            ST2.UndrainedAnalysis = ST1.UndrainedAnalysis
            ST2.Use_FS_Embed = ST1.Use_FS_Embed
            ST2.Use_FS_PAS = ST1.Use_FS_PAS
            ST2.Use_FS_ROT = ST1.Use_FS_ROT
            ST2.UseConventional = ST1.UseConventional
            ST2.UseFE = ST1.UseFE
            ST2.UseSprings = ST1.UseSprings
            ST2.UseWallAxial = ST1.UseWallAxial
            ST2.UseWallFRA = ST1.UseWallFRA
            ST2.UseWallFRP = ST1.UseWallFRP
            ST2.UseWallFS = ST1.UseWallFS
            ST2.UseWallKaC = ST1.UseWallKaC
            ST2.UseWallKpC = ST1.UseWallKpC
            ST2.Resist_UseCaquot = ST1.Resist_UseCaquot
            ST2.Resist_CaquotEquation = ST1.Resist_CaquotEquation
            ST2.Clough_Factors = ST1.Clough_Factors
            ST2.STRIP_BETA = ST1.STRIP_BETA
            ST2.Use_Zcut = ST1.Use_Zcut
            ST2.Zcut = ST1.Zcut
            ST2.UseSimpleSpanMoments = ST1.UseSimpleSpanMoments
            ' With the flag set, ST2's code list is rebuilt from ST1's entries. Without it, ST2
            ' keeps its own entries and only gets a placeholder if the list is empty.
            If CopySoilCodeOptionsB Then
                ST2.SoilCode_Case = ST1.SoilCode_Case
                ST2.SoilCode_Index = ST1.SoilCode_Index
                ST2.SoilCode_Use = ST1.SoilCode_Use
                ST2.UseMultipleCodes = ST1.UseMultipleCodes
                ST2.MultCode.Clear()
                Try
                    ' If ST1.MultCode is Nothing, reading Count throws at once and control jumps
                    ' to the Catch without copying anything.
                    Dim dummy = ST1.MultCode.Count - 1
                    For Each codeUse In ST1.MultCode
                        ST2.MultCode.Add(codeUse.Clone)
                    Next
                Catch ex As Exception
                    Dim dummy = SoilCodeDefaults.ColumnList.Count - 1
                    ' If the copy failed before adding any entry, ST2 gets one enabled entry, so
                    ' its code list is never left empty on that path. Entries copied before the
                    ' failure are kept.
                    If ST2.MultCode.Count = 0 Then
                        ST2.MultCode.Add(New StageListHelpers.SoilCodeEntry With {.Enabled = True})
                    End If
                End Try
            Else
                ' A disabled placeholder entry is added only when ST2 has no entries. Any
                ' exception while checking is swallowed, which leaves the list as it was.
                Try
                    Dim dummy = SoilCodeDefaults.ColumnList.Count - 1
                    If ST2.MultCode.Count = 0 Then
                        ST2.MultCode.Add(New StageListHelpers.SoilCodeEntry With {.Enabled = False})
                    End If
                Catch ex As Exception

                End Try
            End If
            ST2.mElasticLoads = ST1.mElasticLoads
            ST2.Resist_UseLancellotta = ST1.Resist_UseLancellotta
            ST2.EQ_ax = ST1.EQ_ax
            ST2.EQ_az = ST1.EQ_az
            ST2.EQ_UseCodeAx = ST1.EQ_UseCodeAx
            ST2.EQ_CodeIndex = ST1.EQ_CodeIndex
            ST2.EQ_Hexc = ST1.EQ_Hexc
            ST2.EQ_Method = ST1.EQ_Method
            ST2.EQ_Use = ST1.EQ_Use
            ST2.EQ_B = ST1.EQ_B
            ST2.EQ_kFlag = ST1.EQ_kFlag
            ST2.EQ_Ru = ST1.EQ_Ru
            ST2.EQ_Ubot = ST1.EQ_Ubot
            ST2.EQ_Utop = ST1.EQ_Utop
            ST2.EQ_Zbot = ST1.EQ_Zbot
            ST2.EQ_Ztop = ST1.EQ_Ztop
            ST2.EQ_aHbase = ST1.EQ_aHbase
            ST2.EQ_aMax = ST1.EQ_aMax
            ST2.EQ_DXallowDes = ST1.EQ_DXallowDes
            ST2.EQ_Gamma = ST1.EQ_Gamma
            ST2.EQ_R = ST1.EQ_R
            ST2.EQ_kH = ST1.EQ_kH
            ST2.EQ_Kv_DH = ST1.EQ_Kv_DH
            ST2.EQ_S = ST1.EQ_S
            ST2.EQ_St = ST1.EQ_St
            ST2.EQ_Tc = ST1.EQ_Tc
            ST2.EQ_vMax = ST1.EQ_vMax
            ST2.EQ_VmaxByAmax = ST1.EQ_VmaxByAmax
            ST2.EQ_ZS = ST1.EQ_ZS
            ST2.EQ_Fo = ST1.EQ_Fo
            ST2.EQ_UseCodeAx = ST1.EQ_UseCodeAx
            ST2.EQ_SoilType = ST1.EQ_SoilType
            ST2.EQ_WallIsRigid = ST1.EQ_WallIsRigid
            ST2.EQ_Rmethod = ST1.EQ_Rmethod
            ST2.EQ_ITA_alpha = ST1.EQ_ITA_alpha
            ST2.EQ_ITA_beta = ST1.EQ_ITA_beta
            ST2.EQ_ITA_Us = ST1.EQ_ITA_Us
            ST2.EQ_UseWallInertia = ST1.EQ_UseWallInertia
            ST2.EQ_UseCustomHwall = ST1.EQ_UseCustomHwall
            ST2.EQ_Hwall = ST1.EQ_Hwall
            ST2.UseNetWaterForceMethod = ST1.UseNetWaterForceMethod
            ST2.Use50PerCentLimitStiffProfiles = ST1.Use50PerCentLimitStiffProfiles
            ST2.EQ_HydroDynamic_UsePressures = ST1.EQ_HydroDynamic_UsePressures
            ST2.EQ_UseCustomTrapezoid = ST1.EQ_UseCustomTrapezoid
            ST2.EQ_TrapTopPercent = ST1.EQ_TrapTopPercent
            ST2.EQ_IgnoreFreeWaterHydrodynamic = ST1.EQ_IgnoreFreeWaterHydrodynamic
            ST2.EQ_UseAutoActiveSearchFX_EQ = ST1.EQ_UseAutoActiveSearchFX_EQ
            ST2.EQ_MO_TO_ROCK = ST1.EQ_MO_TO_ROCK
            ST2.UseNetWaterForceMethod = ST1.UseNetWaterForceMethod
            ST2.Use50PerCentLimitStiffProfiles = ST1.Use50PerCentLimitStiffProfiles
            ST2.MononobeFormulation = ST1.MononobeFormulation
            ST2.Use_UserTiebackGEOFS = ST1.Use_UserTiebackGEOFS
            ST2.FS_TiebackGEO = ST1.FS_TiebackGEO
            ST2.Use_UserTiebackSTRFS = ST1.Use_UserTiebackSTRFS
            ST2.FS_TiebackSTR = ST1.FS_TiebackSTR
            ST2.PassiveMaxPressure = ST1.PassiveMaxPressure
            ST2.UseMaxPassivePressure = ST1.UseMaxPassivePressure
            ST2.UseElasticityRigidityEquations = ST1.UseElasticityRigidityEquations
            ST2.PARATIE_UseConventionalFS = ST1.PARATIE_UseConventionalFS
            ST2.UseLongTermConditions = ST1.UseLongTermConditions
            ST2.UseWedgeOptimization = ST1.UseWedgeOptimization
            ST2.LimitValue5 = ST1.LimitValue5
            ST2.LimitValue6 = ST1.LimitValue6
            ST2.UseLowerLimit = ST1.UseLowerLimit
            ST2.UseUpperLimit = ST1.UseUpperLimit
            ST2.LimitValue2 = ST1.LimitValue2
            ST2.LimitValue1 = ST1.LimitValue1
            ST2.LimitValue4 = ST1.LimitValue4
            ST2.LimitValue3 = ST1.LimitValue3
            ST2.UseDifferentCenterWaterEL = ST1.UseDifferentCenterWaterEL
            ST2.OptionStoreIntermediateSlopes = ST1.OptionStoreIntermediateSlopes
            ST2.IncludeWallFrictionForClays = ST1.IncludeWallFrictionForClays
            ST2.SlopeCharacterize = ST1.SlopeCharacterize
            ST2.FSslopeMinSuggested = ST1.FSslopeMinSuggested
            ST2.Calculate_AxialGEO = ST1.Calculate_AxialGEO

            ' Custom pressures are cloned only on request; otherwise ST2 keeps its existing
            ' UPRESSL.
            If CopyCustomPressuresB Then ST2.UPRESSL = ST1.UPRESSL.Clone
        End Sub


        ''' <summary>
        ''' Pins the first and last X of every stage's left surface to the project's left and right
        ''' limits. If a surface has a single point, both lines write index 0, and the right limit
        ''' wins.
        ''' </summary>
        Public Sub ResetLeftRightLimits()
            For i = 0 To Stages.GetUpperBound(0)
                Stages(i).LeftSurface(0).X = ProjectInfo.Left
                Stages(i).LeftSurface(Stages(i).LeftSurface.GetUpperBound(0)).X = ProjectInfo.Right
            Next
        End Sub

        ''' <summary>
        ''' Makes stage names unique by comparing each stage, from the last one down, with every
        ''' earlier stage. For example, "A","A","A" becomes "A**","A*","A", because the earlier
        ''' names gain a "*" on each clash.
        ''' </summary>
        Public Sub ExamineStageNames()
            Dim i As Integer, j As Integer
            Dim n As Integer = Stages.GetUpperBound(0)
            If n > 0 Then
                Dim MsgSTR As String = "STAGE "
                Dim MsgSTR2 As String = "Stage "

                ' LangNumber 1 switches the default label prefix to "FASE"/"Fase", so default
                ' names in that language are recognised as well.
                If LangNumber = 1 Then
                    MsgSTR = "FASE "
                    MsgSTR2 = "Fase "
                End If

                For i = n To 1 Step -1
                    j = i - 1
                    While j >= 0
                        If Stages(i).Name = Stages(j).Name Then
                            ' If the earlier stage's name equals stage i's default label, it is
                            ' renamed to its own default label instead. For example, "Stage
                            ' 1","Stage 2","Stage 2" traces to "Stage 0","Stage 1","Stage 2".
                            If Stages(j).Name.ToUpper = MsgSTR & i Then
                                Stages(j).Name = MsgSTR2 & j
                            Else
                                Stages(j).Name = Stages(j).Name & "*"
                            End If
                        End If
                        j -= 1
                    End While
                Next
            End If
        End Sub

        ''' <summary>
        ''' Applies design soil code code1, case codeCase1, to the current stage, or to every stage
        ''' when n1 is 6. The multiple-codes flag is always set on all stages first.
        ''' </summary>
        Public Sub AnalisysCodeSelection(code1 As Integer, codeCase1 As Integer, n1 As Integer, useCodeB As Boolean, useCodeMultB As Boolean)
            Dim j As Integer
            'apply design soil code to stages (n)
            Dim i = StageCur
            Dim n = StageCur
            If n1 = 6 Then
                i = 0
                n = GetNumberOfStages()
            End If
            Try
                'reset the use code to all stages
                For j = 0 To GetNumberOfStages()
                    ' Turning on multiple codes clears single-code use everywhere. The next loop
                    ' can still set SoilCode_Use again for the chosen range, so there the final
                    ' value is useCodeB.
                    Stages(j).UseMultipleCodes = useCodeMultB
                    If useCodeMultB Then Stages(j).SoilCode_Use = False
                Next

                For j = i To n
                    Stages(j).SoilCode_Use = useCodeB
                    ' When useCodeB is False, the stored index and case are left untouched, so
                    ' they come back if the code is turned on again.
                    If useCodeB Then
                        Stages(j).SoilCode_Index = code1
                        Stages(j).SoilCode_Case = codeCase1
                    End If
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Determines the critical loads and stages for all supports, all piles that are active are considered.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub DetermineCriticalLoadsAndStages()
            ' Scans every support and every load index k, with one index per IsActive entry, to
            ' find the highest geotechnical tension and compression ratios. Uses >= so that a tie
            ' moves the critical index to the later support or index. The state flag ends as 2
            ' when any ratio reaches 1, and as 1 otherwise.
            Dim tempSTRmax As Double = 0
            FmaxComp = 0
            RmaxComp = 0
            FmaxTension = 0
            RmaxTension = 0
            '06.23.2019
            'new checks
            RATmaxCompression = 0
            RATmaxTension = 0
            '06.23.2019
            tempSTRmax = 0
            iCritComp = 0
            iCritTen = 0
            '06.24.2023
            RmaxComp_PY = -1
            YmaxComp_PY = 0
            '06.24.2023
            STRmax = 0
            For Each sp In Supports
                ' Every index up to the array's upper bound is examined, whatever the IsActive
                ' flag holds.
                For k = 0 To sp.MyPile.IsActive.GetUpperBound(0)
                    If sp.MyRes.StressCheckGEOtension(k) >= RATmaxTension Then
                        iCritTen = k
                        RATmaxTension = sp.MyRes.StressCheckGEOtension(k)
                        RmaxTension = sp.MyRes.PallGEOtension(k)
                        ' Only negative FxTension counts as tension: -35 gives 35, while +20 gives
                        ' 0.
                        FmaxTension = Math.Abs(Math.Min(sp.MyRes.FxTension(k), 0))
                    End If
                    If sp.MyRes.StressCheckGEOcomp(k) >= RATmaxCompression Then
                        iCritComp = k
                        RATmaxCompression = sp.MyRes.StressCheckGEO(k)
                        RmaxComp = sp.MyRes.PallGEO(k)
                        FmaxComp = sp.MyRes.Fx(k)

                    End If
                    ' StressCheckMaxSTR is one value per support, built up earlier by
                    ' DetermineCriticalStructuralCheck, so here it is only folded into a running
                    ' maximum.
                    tempSTRmax = Math.Max(tempSTRmax, sp.MyRes.StressCheckMaxSTR)
                Next
            Next

            ' The governing ratio is the largest of tension, compression and structural. For
            ' example, 0.8, 0.6 and 1.05 give 1.05, which sets CalculationState to 2.
            STRmax = Math.Max(RATmaxCompression, RATmaxTension)
            STRmax = Math.Max(STRmax, tempSTRmax)

            If STRmax >= 1 Then
                CalculationState = 2
            Else
                CalculationState = 1
            End If


        End Sub


        ''' <summary>
        ''' Does the same scan over every pile of every footing, and also records which footing and
        ''' pile produced the largest ratio. It then calls CalculatePileCapSummary, which runs after
        ''' the maxima are set.
        ''' </summary>
        Public Sub DetermineCriticalLoadsAndStagesFootings(ByVal OptInitVals As Boolean)
            Dim tempSTRmax As Double = 0
            ' With OptInitVals False, the ratios, forces and critical indices from an earlier scan
            ' are kept, so this scan only replaces them when a footing pile meets or exceeds them.
            If OptInitVals Then
                FmaxComp = 0
                RmaxComp = 0
                FmaxTension = 0
                RmaxTension = 0
                '06.23.2019
                'new checks
                RATmaxCompression = 0
                RATmaxTension = 0
                '06.23.2019
                tempSTRmax = 0
                iCritComp = 0
                iCritTen = 0
                STRmax = 0
            End If
            ' Both indices stay -1 when no pile pushes the running maximum above zero, or above
            ' the tempSTRmax2 value already reached.
            iCritFoot = -1
            iCritFTpile = -1
            '06.24.2023
            RmaxComp_PY = -1
            YmaxComp_PY = 0
            '06.24.2023
            Dim tempSTRmax2 As Double
            Dim jfoot As Integer = -1
            For Each ft In Footings
                jfoot += 1
                Dim jpile As Integer = -1
                For Each p In ft.Piles
                    jpile += 1
                    With p.Element
                        For k = 0 To .Pile.IsActive.GetUpperBound(0)
                            If .Results.StressCheckGEOtension(k) >= RATmaxTension Then
                                iCritTen = k
                                RATmaxTension = .Results.StressCheckGEOtension(k)
                                RmaxTension = .Results.PallGEOtension(k)
                                FmaxTension = Math.Abs(Math.Min(.Results.FxTension(k), 0))
                            End If
                            If .Results.StressCheckGEOcomp(k) >= RATmaxCompression Then
                                iCritComp = k
                                RATmaxCompression = .Results.StressCheckGEO(k)
                                RmaxComp = .Results.PallGEO(k)
                                FmaxComp = .Results.Fx(k)
                            End If
                            tempSTRmax = Math.Max(tempSTRmax, .Results.StressCheckMaxSTR)
                            ' A strict > makes the first footing and pile that reaches a new
                            ' overall maximum the critical one. The comparison uses the running
                            ' section maxima, so values carried over from an earlier scan count
                            ' too.
                            If Math.Max(Math.Max(RATmaxTension, RATmaxCompression), tempSTRmax) > tempSTRmax2 Then
                                tempSTRmax2 = Math.Max(Math.Max(RATmaxTension, RATmaxCompression), tempSTRmax)
                                iCritFoot = jfoot
                                iCritFTpile = jpile
                            End If
                        Next
                    End With
                Next
            Next

            ' STRmax is always recomputed here, from the ratios and this call's structural
            ' maximum.
            STRmax = Math.Max(RATmaxCompression, RATmaxTension)
            STRmax = Math.Max(STRmax, tempSTRmax)

            If STRmax >= 1 Then
                CalculationState = 2
            Else
                CalculationState = 1
            End If

            CalculatePileCapSummary()

        End Sub

        ''' <summary>
        ''' For load index MyN, raises each active support's stored structural maximum to include
        ''' that index's ratio. The value never decreases here, so after several calls it holds the
        ''' largest ratio over all the indices passed in.
        ''' </summary>
        Public Sub DetermineCriticalStructuralCheck(ByRef MyN As Integer)
            For i = 0 To Supports.Count - 1
                If Supports(i).MyPile.IsActive(MyN) Then
                    Supports(i).MyRes.StressCheckMaxSTR = Math.Max(Supports(i).MyRes.StressCheckMaxSTR, Supports(i).MyRes.StressCheckSTR(MyN))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reads design code mode GeneralType and pushes its concrete and steel code indices and
        ''' safety factors onto the section. With MakeAllItemsConsistentB set, it also writes those
        ''' factors into every stage and tieback and into each stage's tieback settings.
        ''' PreselectGeoRecommend is ByRef, so a choice made in the dialog is stored for later
        ''' calls.
        ''' </summary>
        Public Sub PassStructuralCodeSettingsToDS(ByRef GeneralType As Integer, ByRef MakeAllItemsConsistentB As Boolean, ByRef PreselectGeoRecommend As Integer)
            'update struct code settings
            'also allows to change all elements in section
            Dim ConcreteCodeIndex As Integer
            Dim j As Integer
            Dim SteelCodeIndexALL As Integer
            Dim SteelCodeIndexULT As Integer
            Dim FS_Geo As Double
            Dim FS_ULT As Double
            Dim FS_STR As Double = 0.6
            Dim FS_STRhighstrength As Double = 0.6
            Dim FS_STRwall As Double = 1.7
            Dim FS_STRhorizontalCompBrace As Double = 0.5

            ConcreteCodeIndex = SoilCodeDefaults.CodeModes(GeneralType).ConcCodeIndex
            ' The allowable and ultimate steel code indices are read from the mode's MinLength and
            ' MaxLength fields.
            SteelCodeIndexALL = SoilCodeDefaults.CodeModes(GeneralType).MinLength
            SteelCodeIndexULT = SoilCodeDefaults.CodeModes(GeneralType).MaxLength
            FS_ULT = SoilCodeDefaults.CodeModes(GeneralType).FS_ULT
            FS_STR = SteelCodes.CodeRecords(SteelCodeIndexALL).Yield

            j = SoilCodeDefaults.CodeModes(GeneralType).SteelCodeIndex
            FS_Geo = SoilCodeDefaults.CodeModes(GeneralType).FsGeo

            FS_STRwall = SoilCodeDefaults.CodeModes(GeneralType).ModeValueK
            '05/31/2022
            FS_STRhorizontalCompBrace = SoilCodeDefaults.CodeModes(GeneralType).MinValue

            ConcCodeIndex = ConcreteCodeIndex
            MySupportConcCodeALL = ConcreteCodeIndex
            MySupportConcCodeULT = ConcreteCodeIndex
            MySteelCode = j
            SteelCodeIndex = j
            MySupportSteelCodeALL = SteelCodeIndexALL
            MySupportSteelCodeULT = SteelCodeIndexULT

            FS_STR = SteelCodes.CodeRecords(SteelCodeIndexALL).Yield
            FS_STRhighstrength = SteelCodes.CodeRecords(MySupportSteelCodeALL).Ultimate
            ' Active modes take the structural factors straight from the mode. Otherwise they come
            ' from the steel records' yield and ultimate values.
            If SoilCodeDefaults.CodeModes(GeneralType).Active Then
                FS_STR = SoilCodeDefaults.CodeModes(GeneralType).FS_TiebackSTR
                FS_STRhighstrength = SoilCodeDefaults.CodeModes(GeneralType).ModeValueT
            End If
            ' The brace factor is 90% of FS_STR with a floor of 0.5. For example, 0.6 gives 0.54,
            ' and 0.5 gives 0.5 because 0.45 is raised to the floor.
            FS_STRhorizontalCompBrace = Math.Max(0.9 * FS_STR, 0.5)
            Dim k As Integer
            ' Hollow modes carry several skin-resistance factors, and FS_Geo is taken from the one
            ' chosen.
            If SoilCodeDefaults.CodeModes(GeneralType).Hollow Then
                If PreselectGeoRecommend >= 0 Then
                    k = PreselectGeoRecommend
                Else
                    Dim Str1 As String
                    Dim MySelStr() As String
                    Str1 = "Multiple recommendations for skin resistance of ground anchors."
                    Dim STR_M As String = "Design code has multiple recommendations for skin resistance of ground anchors, please select one."

                    k = SoilCodeDefaults.CodeModes(GeneralType).ModeValuesO.GetUpperBound(0)
                    ReDim MySelStr(k)
                    For i = 0 To k
                        ' Each label is padded and then cut to 15 characters so the values line
                        ' up. For example, 2.5 gives "FS.qSkin = 2.5 " followed by ": " and the
                        ' label, while a value such as 1.125 is cut to "FS.qSkin = 1.12".
                        MySelStr(i) = "FS.qSkin = " & Math.Round(SoilCodeDefaults.CodeModes(GeneralType).ModeValuesO(i), 3) & Space(100)
                        MySelStr(i) = MySelStr(i).Substring(0, 15)
                        MySelStr(i) = MySelStr(i) & ": " & SoilCodeDefaults.CodeModes(GeneralType).Labels(i)
                    Next

                    Dim FrmtmpX As New FRM_OptimizeSlabsSelect(MySelStr, Str1, STR_M)
                    ' A negative return, such as from a cancelled dialog, falls back to
                    ' recommendation 0.
                    k = Math.Max(FrmtmpX.MyVAL, 0)
                    FrmtmpX.Dispose()
                    PreselectGeoRecommend = k
                End If
                FS_Geo = SoilCodeDefaults.CodeModes(GeneralType).ModeValuesO(k)
            End If

            If MakeAllItemsConsistentB Then
                Try
                    ' One Try covers the whole stage loop, so an error stops the updates for the
                    ' remaining stages.
                    k = Stages.GetUpperBound(0)
                    For i = 0 To k
                        Stages(i).Use_UserTiebackGEOFS = True
                        Stages(i).FS_TiebackGEO = FS_Geo
                        Stages(i).FS_TiebackSTR = FS_STRhighstrength
                        Stages(i).UseWallFS = True
                        Stages(i).FS_STR_Wall = FS_STRwall

                        If Stages(i).SoilCode_Use Then
                            'use soil code use wall safety factor
                            Dim jtype As Integer = Stages(i).SoilCode_Index
                            Dim jcase = Stages(i).SoilCode_Case
                            ' A stage on a soil code whose case applies the wall factor uses the
                            ' mode's FS_ULT instead of the user wall factor.
                            If SoilCodeDefaults.Columns(jtype).Cases(jcase).UseWallFS Then Stages(i).FS_STR_Wall = FS_ULT
                        End If

                    Next


                Catch ex As Exception

                End Try

                Dim YieldStrength_QL As Double
                YieldStrength_QL = 120
                ' A yield threshold of 120 in unit system 0 is scaled by the ratio of E factors.
                ' When UnitSystem is 1, the ratio is 1 and the threshold stays 120.
                YieldStrength_QL = YieldStrength_QL * UnitConvert(0).E / UnitConvert(ProjectInfo.UnitSystem - 1).E 'convert to current unit system

                Try
                    For i = 0 To Tiebacks.GetUpperBound(0)
                        Tiebacks(i).FSgeo = FS_Geo
                        Tiebacks(i).AllSTR = FS_STR
                        ' Tiebacks whose Fy is above the threshold count as high-strength and take
                        ' the high-strength allowable factor.
                        If Tiebacks(i).Fy > YieldStrength_QL Then Tiebacks(i).AllSTR = FS_STRhighstrength
                        ' Fmax is the capacity at the ultimate steel yield, and Fall is the
                        ' capacity at FS_STR. Both are rounded to 2 decimals.
                        Tiebacks(i).Fmax = Math.Round(Tiebacks(i).TiebackFmax(ProjectInfo, SteelCodes.CodeRecords(MySupportSteelCodeULT).Yield), 2)
                        Tiebacks(i).Fall = Math.Round(Tiebacks(i).TiebackFmax(ProjectInfo, FS_STR), 2)
                    Next
                Catch ex As Exception

                End Try
                'this setting is also stored for each design stage
                'in theory could still differ but we prefer to be consistent here
                Try
                    For i = 0 To Stages.GetUpperBound(0)
                        Stages(i).GeneralInfo.MyTB.FSgeo = FS_Geo
                        Stages(i).GeneralInfo.MyTB.AllSTR = FS_STRhorizontalCompBrace
                    Next
                Catch ex As Exception

                End Try


            End If
        End Sub

        ''' <summary>
        ''' Creates one new design section per case of soil code CodeIndex and links each one back
        ''' to section nDES. A linked source section is refused: the message is shown, and the
        ''' thrown exception is caught right below, which ends the call quietly.
        ''' </summary>
        Public Sub GenerateAllSoilCodeCases(ByRef DS() As DesignSection, ByRef nDES As Integer, ByRef CodeIndex As Integer)
            Dim j As Integer
            Dim ndx As Integer
            'apply design soil code and create links
            Dim Nstill As Integer
            Nstill = nDES
            Try
                If DS(nDES).LinkToDesignSection Then
                    MsgBox("Section is linked to design section " & DS(nDES).LinkIndex & ":" & DS(DS(nDES).LinkIndex).Name & vbCrLf &
                           "Please select a non-linked section to perform this operation.", MsgBoxStyle.OkOnly,
                           "Warning: Cannot Perform Operation")
                    Throw New Exception
                End If

                For j = 0 To SoilCodeDefaults.Columns(CodeIndex).Cases.Count - 1
                    'create link
                    ndx = nDES + 1 + j
                    ADD_DesignSection(DS, nDES, True)
                    ' nDES is ByRef and can be changed by ADD_DesignSection, so it is put back to
                    ' the source index after each call.
                    nDES = Nstill
                    ' Case j is applied to every stage (n1 = 6), with multiple-code mode turned
                    ' off.
                    AnalisysCodeSelection(CodeIndex, j, 6, True, False)
                    nDES = Nstill
                    ' Names take the form "source index: code name: case name".
                    DS(ndx).Name = nDES & ": " & SoilCodeDefaults.Columns(CodeIndex).Name & ": " & SoilCodeDefaults.Columns(CodeIndex).Cases(j).Name
                    DS(ndx).BoringIndex = DS(ndx).BoringIndex
                    DS(ndx).LinkToDesignSection = True
                    DS(ndx).LinkIndex = nDES
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Returns the related concrete code for ConcCodeIndex1 when a service variant can be used;
        ''' otherwise it returns ConcCodeIndex1 unchanged. Any exception also leaves the unchanged
        ''' index.
        ''' </summary>
        Public Function ExamineIfServiceConcreteCodeCanBeApplied(ByRef ConcCodeIndex1 As Integer, ByRef UserCodeIndex1 As Integer) As Integer
            Dim i As Integer, j As Integer = -1
            ExamineIfServiceConcreteCodeCanBeApplied = ConcCodeIndex1

            Try
                ' The swap is only possible when the code has a related code and is not itself an
                ' allowable code.
                If ConcreteCodes(ConcCodeIndex1).HasRelevantOppositeCode And Not ConcreteCodes(ConcCodeIndex1).IsAllowable Then
                    j = ConcreteCodes(ConcCodeIndex1).RelevantCodeIndex
                Else
                    Exit Function
                End If

                ' In multiple-code mode, the user's code must have a service first case.
                If Stages(0).UseMultipleCodes Then
                    If Not SoilCodeDefaults.ColumnList(UserCodeIndex1).Cases(0).IsService Then
                        Exit Function
                    End If
                End If

                For i = 0 To Stages.GetUpperBound(0) 'not allowing STAGE conditions
                    ' Any stage using a soil code with an index above 0 blocks the swap.
                    If Stages(i).SoilCode_Use And Stages(i).SoilCode_Index > 0 Then Exit Function
                Next

                ExamineIfServiceConcreteCodeCanBeApplied = j
            Catch ex As Exception

            End Try

        End Function


        ''' <summary>
        ''' Returns the wall safety factor for stage MyN and reports whether the user set it. Stage
        ''' 0's multiple-codes flag decides the mode for every stage. The factor defaults to 1 when
        ''' no rule applies.
        ''' </summary>
        Public Function WallSafetyFactorUsed(ByRef MyN As Integer, ByRef IsUserDefined As Boolean) As Double
            WallSafetyFactorUsed = 1
            IsUserDefined = False

            If Not Stages(0).UseMultipleCodes Then
                ' A stage on a single soil code whose case does not apply a wall factor gets 1,
                ' and its own FS_STR_Wall is not used.
                If Stages(MyN).SoilCode_Use Then
                    If SoilCodeDefaults.Columns(Stages(MyN).SoilCode_Index).Cases(Stages(MyN).SoilCode_Case).UseWallFS Then
                        WallSafetyFactorUsed = SoilCodeDefaults.Columns(Stages(MyN).SoilCode_Index).Cases(Stages(MyN).SoilCode_Case).F_Wall
                        IsUserDefined = False
                    End If
                Else
                    If Stages(MyN).UseWallFS Then
                        WallSafetyFactorUsed = Stages(MyN).FS_STR_Wall
                        IsUserDefined = True
                    End If
                End If
            Else
                ' In multiple-code mode, the first case of the current user code decides whether
                ' the code factor or the stage's own factor applies.
                Dim jj As Integer = Return_CurrentUserSoilCode()
                If Not SoilCodeDefaults.ColumnList(jj).Cases(0).UseWallFS Then
                    If Stages(MyN).UseWallFS Then
                        WallSafetyFactorUsed = Stages(MyN).FS_STR_Wall
                        IsUserDefined = True
                    End If
                Else
                    WallSafetyFactorUsed = SoilCodeDefaults.ColumnList(jj).Cases(0).F_Wall
                    IsUserDefined = False
                End If
            End If
        End Function

        ''' <summary>
        ''' Looks up the user code index and passes it, with i and tempUserCode unchanged, to the
        ''' three-argument overload.
        ''' </summary>
        Public Sub Return_TempUserCode(ByRef i As Integer, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet)
            Dim j = Return_UserCodeIndex()
            Return_TempUserCode(i, j, tempUserCode)
        End Sub


    End Class

End Module
