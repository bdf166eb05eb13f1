Partial Module SummaryTableBuilder

#Region "staging"

    ''' <summary>
    ''' ADD ONE STAGE OF DESIGN SECTION
    ''' </summary>
    ''' <param name="dsArr">Design section data list</param>
    ''' <param name="dsIndx">pointer of the list dsArr</param>
    ''' <remarks>new stage is constructed the same way as the last one</remarks>
    Public Sub AddStageDS(ByRef dsArr() As DesignSection, ByRef dsIndx As Integer)
        ' The children are looked up in CountryLookup.Project3D, but every copy and stage change
        ' below goes through dsArr, so an index found there is used directly as an index into
        ' dsArr.
        Dim children() As Integer
        Dim i As Integer, ChildIndx As Integer

        'EXTRACT INDEXES OF ALL DESIGN SECTIONS THAT HAVE
        'CURRENT DESIGN SECTION AS THEIR PARENTS
        FindAllChildrenIndexes(children, dsIndx, CountryLookup.Project3D)

        'EXTRACT INDEX OF PARENT OF CURRENT DESIGN SECTION
        Dim parent As Integer = GetMyDSparent(dsArr, dsIndx)


        ' Each child is first overwritten with the parent's data and then gets its own new stage,
        ' all before the parent changes. A child that throws is skipped without a message, and the
        ' remaining children still run.
        If Not children Is Nothing Then
            For i = 0 To children.GetUpperBound(0)

                Try
                    ChildIndx = children(i)
                    Copy_DesignSection(dsArr(parent), dsArr(ChildIndx), True, True, True, True,
                             True, True, False, False, False, False)
                    ' This is the single-section overload, which appends one stage at the end of
                    ' this child's list.
                    AddStageDS(dsArr(ChildIndx))
                Catch ex As Exception

                End Try
            Next
        End If

        'CALL add stage for active design section
        AddStageDS(dsArr(parent))

        ' Stage names are examined only after the parent and all children have their new stage.
        ' The child loop below is outside any Try, so an error in one child ends the method.
        dsArr(parent).ExamineStageNames()

        If Not children Is Nothing Then


            For i = 0 To children.GetUpperBound(0)

                'ASSIGN CHILD INDEX
                ChildIndx = children(i)

                dsArr(ChildIndx).ExamineStageNames()
            Next
        End If
    End Sub


    ''' <summary>
    ''' Appends one stage at the end of a single section and makes it current, clearing calculated
    ''' results first. Nstages is resynced from Stages.Count before and after, so a stale count
    ''' cannot misplace the stage: with 3 stages Nstages becomes 2, the stage is added at index 3,
    ''' then Nstages and CurrentStage both become 3.
    ''' </summary>
    Public Sub AddStageDS(ByRef ds As DesignSection)
        ResetCalculatedDesignSection(ds, False)
        ds.Nstages = ds.Stages.Count - 1
        ds.AddStage(ds.Stages, ds.Nstages + 1)
        ds.Nstages = ds.Stages.Count - 1
        ds.CurrentStage = ds.Nstages
    End Sub


    ''' <summary>
    ''' DELETE ONE STAGE OF DESIGN SECTION
    ''' </summary>
    ''' <param name="dsArr">Design section data list</param>
    ''' <param name="dsIndx">pointer of the list dsArr</param>
    ''' <param name="si">The index of the stage to delete</param>
    ''' <remarks></remarks>
    Public Sub DeleteStageDS(ByRef dsArr() As DesignSection, ByRef dsIndx As Integer, ByRef si As Integer,
                             ByRef IsCalledFromActiveStageChange As Boolean)
        ' Children are gathered the same way as in AddStageDS, whichever linked section dsIndx
        ' points to.
        Dim children() As Integer
        Dim i As Integer, ChildIndx As Integer

        'EXTRACT INDEXES OF ALL DESIGN SECTIONS THAT HAVE
        'CURRENT DESIGN SECTION AS THEIR PARENTS
        FindAllChildrenIndexes(children, dsIndx, CountryLookup.Project3D)

        'EXTRACT INDEX OF PARENT OF CURRENT DESIGN SECTION
        Dim parent As Integer = GetMyDSparent(dsArr, dsIndx)

        ' Each child is refreshed from the parent before stage si is removed from it, so parent
        ' and children delete the same position. Errors are swallowed for each child.
        If Not children Is Nothing Then
            For i = 0 To children.GetUpperBound(0)

                'ASSIGN CHILD INDEX
                Try
                    ChildIndx = children(i)
                    Copy_DesignSection(dsArr(parent), dsArr(ChildIndx), True, True, True, True,
                             True, True, False, False, False, False)

                    'DELETE STAGE 
                    DeleteStageDS(dsArr(ChildIndx), si)

                    ' When the delete comes from changing the active stage, CurrentStage is
                    ' clamped to the new last index. For example, with 4 stages and CurrentStage
                    ' 3, one delete leaves 3 stages and CurrentStage becomes Min(3, 2) = 2.
                    If IsCalledFromActiveStageChange = True Then dsArr(ChildIndx).CurrentStage =
                              System.Math.Min(dsArr(ChildIndx).CurrentStage, dsArr(ChildIndx).Stages.Count - 1)
                Catch ex As Exception

                End Try
            Next
        End If

        'CALL delete stage for active design section
        DeleteStageDS(dsArr(parent), si)

        ' The parent is clamped the same way, after its own deletion.
        If IsCalledFromActiveStageChange = True Then
            dsArr(parent).CurrentStage =
                 System.Math.Min(dsArr(parent).CurrentStage, dsArr(parent).Stages.Count - 1)
        End If

    End Sub


    ''' <summary>
    ''' Removes stage si from one section and leaves Nstages equal to the new last stage index.
    ''' </summary>
    Public Sub DeleteStageDS(ByRef ds As DesignSection, ByRef si As Integer)

        ' The global calculated flag is cleared before anything else, so results count as stale
        ' even if the deletion below fails.
        UnitConversions.IsCalculated = False

        ' A failure inside DeleteStage is shown in a message box instead of being thrown, and the
        ' reset and recount after the Try still run.
        Try
            ds.Nstages = ds.Stages.Count - 1
            Dim i As Integer = ds.Nstages

            ds.DeleteStage(ds.Stages, si)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "")
        End Try


        ' Results are reset and Nstages is resynced after the list has shrunk. With 4 stages
        ' before the delete, Nstages ends at 2.
        ResetCalculatedDesignSection(ds, False)
        ds.Nstages = ds.Stages.Count - 1
    End Sub


    ''' <summary>
    ''' insert one stage of design section
    ''' </summary>
    ''' <param name="dsArr">Design section data list</param>
    ''' <param name="dsIndx">pointer of the list dsArr</param>
    ''' <param name="si">The index of the new_Stage</param>
    Public Sub InsertStageDS(ByRef dsArr() As DesignSection, ByRef dsIndx As Integer, ByRef si As Integer)
        ' Inserts a stage at position si in the parent and in every section linked to it. Unlike
        ' AddStageDS, results are reset after the insert rather than before.
        Dim children() As Integer
        Dim i As Integer, ChildIndx As Integer

        'EXTRACT INDEXES OF ALL DESIGN SECTIONS THAT HAVE
        'CURRENT DESIGN SECTION AS THEIR PARENTS
        FindAllChildrenIndexes(children, dsIndx, CountryLookup.Project3D)

        'EXTRACT INDEX OF PARENT OF CURRENT DESIGN SECTION
        Dim parent As Integer = GetMyDSparent(dsArr, dsIndx)

        If Not children Is Nothing Then
            For i = 0 To children.GetUpperBound(0)

                'ASSIGN CHILD INDEX
                Try
                    ChildIndx = children(i)
                    ' Each child takes the parent's data first, so the insert lands at the same
                    ' position si in matching stage lists. A failing child is skipped.
                    Copy_DesignSection(dsArr(parent), dsArr(ChildIndx), True, True, True, True,
                             True, True, False, False, False, False)
                    dsArr(ChildIndx).InsertStage(dsArr(ChildIndx).Stages, si)
                    ResetCalculatedDesignSection(dsArr(ChildIndx), False)
                Catch ex As Exception

                End Try
            Next
        End If

        ' The parent is changed only after all children.
        dsArr(parent).InsertStage(dsArr(parent).Stages, si)
        ResetCalculatedDesignSection(dsArr(parent), False)

        'UPDATE STAGE NAMES

        dsArr(parent).ExamineStageNames()

        ' Names are examined last, once every list already holds the inserted stage. This loop has
        ' no Try, so an error here ends the method.
        If Not children Is Nothing Then

            For i = 0 To children.GetUpperBound(0)

                'ASSIGN CHILD INDEX
                ChildIndx = children(i)
                dsArr(ChildIndx).ExamineStageNames()

            Next
        End If

    End Sub

    ''' <summary>
    ''' sets up the default stages of a design section
    ''' </summary>
    Public Sub SetUpDefaultStages(ByRef stages As List(Of StageListHelpers.StageSettings), ByRef nstages As Integer, ByRef c As DesignSection)

        ' first is 0 on both paths, so the first loop builds exactly one stage, named "Stage 0",
        ' and nstages ends at 0.
        Dim i As Integer
        Dim first As Integer = 0
        nstages = 0

        If UnitConversions.DataFileFound = True Then
            first = 0
            nstages = first
        End If

        ' A new list replaces whatever the caller's variable held, through ByRef.
        stages = New List(Of StageListHelpers.StageSettings)

        For i = 0 To first

            stages.Add(New StageListHelpers.StageSettings)


            ' Each stage gets 15 left-surface points, indexes 0 to 14; only points 0 to 3 are
            ' filled here.
            ReDim stages(i).LeftSurface(14)

            stages(i).Name = "Stage " & i

            'coordinates

            stages(i).LeftSurface(0).X = c.ProjectInfo.Left
            ' The ground elevation comes from Layers(1) of the boring chosen by the section's
            ' BoringIndex.
            stages(i).LeftSurface(0).Y = CountryLookup.Project3D.Borings(c.BoringIndex).Layers(1).EL

            ' Points 1 and 3 sit at 1/20 and 1.1/20 of the width from the left edge, rounded to 3
            ' decimals, and point 2 sits at the right edge. For example, with Left 0 and Right
            ' 100, the X values are 5, 5.5 and 100.
            stages(i).LeftSurface(1).X = Math.Round((c.ProjectInfo.Right - stages(i).LeftSurface(0).X) / 20.0 + stages(i).LeftSurface(0).X, 3)
            stages(i).LeftSurface(3).X = Math.Round((c.ProjectInfo.Right - stages(i).LeftSurface(0).X) * 1.1 / 20.0 + stages(i).LeftSurface(0).X, 3)
            stages(i).LeftSurface(2).X = c.ProjectInfo.Right

            ' All four points share the ground elevation, so the default surface is flat.
            stages(i).LeftSurface(1).Y = stages(i).LeftSurface(0).Y
            stages(i).LeftSurface(3).Y = stages(i).LeftSurface(0).Y
            stages(i).LeftSurface(2).Y = stages(i).LeftSurface(0).Y

            'defaults wall properties

            stages(i).UseStandardRect = False
            stages(i).GeneralInfo = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(CountryLookup.GeneralInfo)
        Next

        If UnitConversions.DataFileFound = True Then
            i = 3
            If i <= nstages Then
                stages(i).LeftSurface(3).X = 10
                stages(i).LeftSurface(3).Y = stages(i).LeftSurface(3).Y + 0.85
                stages(i).LeftSurface(1).Y = stages(i).LeftSurface(3).Y
                stages(i).LeftSurface(0).Y = stages(i).LeftSurface(3).Y

                i = 2
                If i <= nstages Then
                    stages(i).LeftSurface(0).Y = stages(i).LeftSurface(0).Y
                    stages(i).LeftSurface(1).Y = stages(i).LeftSurface(1).Y

                    i = 15
                    If i <= nstages Then
                        stages(i).LeftSurface(0).Y = stages(i).LeftSurface(0).Y + 0.96
                        stages(i).LeftSurface(1).Y = stages(i).LeftSurface(1).Y + 0.96
                    End If
                End If
            End If
        End If

        ' The second loop fills every analysis setting for stages 0 to nstages. GeneralInfo is
        ' created again only when it is missing.
        For i = 0 To nstages

            stages(i).MultCode = New List(Of StageListHelpers.SoilCodeEntry)
            stages(i).MultCode.Add(New StageListHelpers.SoilCodeEntry() With {.CodeIndex = 0, .Enabled = False})
            stages(i).SurfaceLineList.Clear()

            If stages(i).GeneralInfo Is Nothing Then stages(i).GeneralInfo = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(CountryLookup.GeneralInfo)

            stages(i).GeneralInfo.FS_HelicalBearing = 1.1
            stages(i).GeneralInfo.FS_HelicalShaft = 1.1
            stages(i).UseConventional = True
            stages(i).UseSprings = True
            stages(i).UseFE = False

            stages(i).Drive_Ka = True
            stages(i).Drive_Ko = False
            stages(i).Drive_Peck = False
            stages(i).Drive_KaTrapezoid = False
            stages(i).Drive_Ka_Mult = 1.0
            ' 108 / 375 evaluates to 0.288.
            stages(i).Drive_Ka_Htri = 108 / 375
            stages(i).Drive_TwoStep_Rect = False
            stages(i).Drive_Custom = False
            ' UnitSystem 1 uses 18 and 36 as they are. Otherwise both values are scaled by the
            ' ratio of MaterialTable(1).SectionModulus to MaterialTable(UnitSystem -
            ' 1).SectionModulus and rounded to 3 decimals. For UnitSystem 2 that is table 1 over
            ' table 1, a factor of 1. A ratio of 2 would give 36 and 72.
            If CountryLookup.GeneralInfo.UnitSystem = 1 Then

                stages(i).Drive_TwoStep_RM1 = 18
                stages(i).Drive_TwoStep_RM2 = 36

            Else

                Dim unitFactor As Double = UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1).SectionModulus

                stages(i).Drive_TwoStep_RM1 = Math.Round(18 * unitFactor, 3)
                stages(i).Drive_TwoStep_RM2 = Math.Round(36 * unitFactor, 3)
            End If
            stages(i).Drive_Zero_BelowSubgrade = False
            stages(i).Drive_ForceKaBelowSubgrade = False

            stages(i).Resist_Ko = False
            stages(i).Resist_Kp = True
            stages(i).Resist_Ko_Custom = False
            stages(i).Resist_Ko_M = 2
            stages(i).Resist_KpDIV = 2
            stages(i).Resist_KpMult = False
            stages(i).Resist_CaquotEquation = False

            stages(i).FreeEarth = True
            stages(i).FixedEarth = False
            stages(i).Multi_Auto = False
            stages(i).Multi_Fixed = True
            stages(i).Mutli_PreviousDx = False

            stages(i).Use_FS_PAS = True
            stages(i).Use_FS_ROT = True
            stages(i).Use_FS_Embed = True

            stages(i).UseWallFRA = False
            stages(i).UseWallFRP = False
            stages(i).UseWallKaC = False
            stages(i).UseWallKpC = False
            stages(i).UseWallAxial = False
            stages(i).UseWallFS = True
            stages(i).FS_STR_Wall = 1.1

            stages(i).EQ_Use = False

            stages(i).EQ_ax = 0.16
            stages(i).EQ_az = 0.16
            stages(i).EQ_Method = 0
            stages(i).EQ_CodeIndex = 0
            stages(i).EQ_B = 0.25
            stages(i).EQ_St = 0.2

            stages(i).Clough_Calculate = True
            stages(i).Calculate_BasalFS = True

            stages(i).mElasticLoads = 0.2
            ' Start dates are spaced 60 days apart by stage index, so stage 0 starts today. Adding
            ' 182.5 days puts each end date at noon, half a day past a whole day.
            stages(i).Stage_StartDate = Today.Date.AddDays(60 * i)
            stages(i).Stage_Duration = 182.5
            stages(i).Stage_EndDate = stages(i).Stage_StartDate.AddDays(182.5)
            stages(i).Stage_Overlap = 0.16

            stages(i).EQ_Fo = 0.16
            stages(i).EQ_R = 0.2
            stages(i).EQ_Gamma = 0.2
            stages(i).EQ_S = 0.2
            stages(i).EQ_DXallowDes = 0.16
            stages(i).EQ_aHbase = 0.16
            stages(i).EQ_aMax = 0.16
            stages(i).EQ_vMax = 0.16
            stages(i).EQ_VmaxByAmax = 0.16
            stages(i).EQ_Tc = 0.16
            stages(i).EQ_kFlag = 0
            stages(i).EQ_Kv_DH = 0.16
            stages(i).EQ_Kv_UH = 0.16
            stages(i).EQ_ZS = 0.16
            stages(i).EQ_Ubot = 0.16
            stages(i).EQ_Utop = 0.16
            stages(i).EQ_Zbot = 0.16
            stages(i).EQ_Ztop = 0.16
            stages(i).EQ_UseCodeAx = False
            stages(i).EQ_SoilType = ""
            stages(i).EQ_WallIsRigid = False
            stages(i).EQ_ITA_alpha = 0.16
            stages(i).EQ_ITA_Us = 0.16
            stages(i).EQ_ITA_beta = 0.16
            stages(i).EQ_UseCustomHwall = False
            stages(i).EQ_UseWallInertia = False
            stages(i).IncludeInReport = True
            stages(i).UseNetWaterForceMethod = True
            stages(i).UndrainedAnalysis = 3
            stages(i).UseMaxPassivePressure = False
            stages(i).PassiveMaxPressure = 20.0
            stages(i).PARATIE_UseConventionalFS = False
            stages(i).STRIP_BETA = 0.45
            stages(i).UseWedgeOptimization = True
            stages(i).UseParameterSetA = False
            stages(i).UseParameterSetB = False
            stages(i).ToleranceA = 0.01
            stages(i).ToleranceB = 0.01
            stages(i).RatioA = 0.2
            stages(i).FactorA = 0.25
            stages(i).RatioB = 0.2
            stages(i).FactorB = 0.25

            stages(i).Use_UserTiebackSTRFS = False
            stages(i).FS_TiebackSTR = 1.5
            stages(i).UseDifferentCenterWaterEL = False
            stages(i).IncludeWallFrictionForClays = False
            stages(i).IncludeInReport = True
            stages(i).SlopeCharacterize = 0
            stages(i).FSslopeMinSuggested = 1.5
            stages(i).UseSprings = False

        Next

        c.STAT_Use = False
        ' 50 * 1.3 = 65, which is stored in the Integer field as 65.
        c.STAT_nITER = 50 * 1.3
        c.STAT_Confidence = 1.96
        c.STAT_AutoSTRconfidence = False

        ' Only when a data file was found is the project top placed 0.9 above stage 0's ground
        ' elevation (10.0 gives 10.9). The section's Geometry and ProjectInfo tops are then read
        ' from CountryLookup.GeneralInfo.Top.
        If UnitConversions.DataFileFound = True Then
            CountryLookup.Project3D.GeneralInfo.Top = stages(0).LeftSurface(0).Y + 0.9
            c.Geometry.Top = CountryLookup.GeneralInfo.Top
            c.ProjectInfo.Top = CountryLookup.GeneralInfo.Top
        End If

    End Sub

#End Region

End Module
