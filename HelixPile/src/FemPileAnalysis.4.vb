' Computes soil resistance, drilling-fluid pressure, pipe weight and push/pull thrust at points
' along a drilled pipe alignment, and stores the results on StageResult points.
' CalculateForHYDfractureProject3D first builds one LineResult per analysed profile through
' SetResultPointsForLineP3, which densifies the path and adds one StageResult per active stage. It
' then runs each StageResult through the per-point soil pass, CalculateDrillFluidPressure and the
' later pressure, settlement and max-value steps. Inside a stage, SetPipeWeightAndUpliftsEtc
' writes INST.Inertia, which the side-resistance code reads. SetResPointSideResETC builds PileNode
' lists; SetResPointSideResistances and CalculateTorquesPushEtc fill them, and
' CalculatePushPullThrust sums each point's Cost along the path.
Partial Module FemPileAnalysis

    Partial Public Class CalculationInputs

        ''' <summary>
        ''' Runs the per-point soil pass for one design section. For each result point it takes the
        ''' boring at the point's X, calls the section's SVE_DS, sets Load from the surface, then
        ''' builds that point's resistance nodes. istr, not Stage, is the stage passed on to
        ''' SetResPointSideResETC.
        ''' </summary>
        Public Sub CalculateThrustsForDS(ByRef msh As SummaryTableBuilder.DesignSection,
                                         ByRef Stage As Integer,
                                         ByRef TEMP_UserCodes As List(Of EarthPressure.SoilLayer2),
                                         ByRef ProjectData As CountryLookup.ProjectModel,
                                         ByRef RESDS As StageResult,
                                         ByRef VA As SoilCodeDefaults.SoilCodeSet,
                                         ByRef istr As Integer,
                                         ByRef HYDrch As AlignmentModule.Alignment)

            ' The design section and its water entry are taken at fixed indices from
            ' BinaryResources. Here gamaW is not scaled by GeneralInfo.Gap, unlike the other
            ' callers in this module.
            Dim Section As SummaryTableBuilder.DesignSection = ProjectData.DesignSections(BinaryResources.GetInt(1))

            Dim gamaW As Double = Section.Water(BinaryResources.GetInt(1)).Height

            Dim Ps As SteelBeamXml.SteelBeamSection
            Ps = GetSteelBeamFromSubwayAlignment(HYDrch, ProjectData)


            ' Only in this ThrustCalcMode are curve radii and pipe weights set before the loop.
            ' SetResPointSideResETC reaches SideResistanceIndustryBasicMethod, which reads
            ' INST.Inertia from SetPipeWeightAndUpliftsEtc.
            If Me.ThrustCalcMode = BinaryResources.GetInt(3) Then


                Me.SetCurveRadiusValues(RESDS, ProjectData.GeneralInfo, ProjectData, HYDrch)

                Call Me.SetPipeWeightAndUpliftsEtc(RESDS, HYDrch, ProjectData)

            End If


            For Each Pnt In RESDS.Points

                ' aG is passed as iW, the amount added to each node's SafetyMargin in
                ' SetResPointSideResETC. It is reset on every point.
                Dim aG As Double = BinaryResources.GetDouble(8)


                Dim CSL0 As BoringHelpers.Boring = msh.BoringAtX(Pnt.Position.X, Stage,
                                                                 TEMP_UserCodes,
                                                                 ProjectData.Borings, ProjectData,
                                                                 BinaryResources.GetInt(0) <> 0)  ' DETERMINE STRATIGRAPHY AT CL
                Dim aB As Double = BinaryResources.GetDouble(8)

                Call msh.SVE_DS(Stage,
                                Pnt.Position.X, Pnt.Position.Z, CSL0,
                                BinaryResources.GetInt(0) <> 0,
                                TEMP_UserCodes,
                                msh, BinaryResources.GetInt(1) <> 0, VA, BinaryResources.GetInt(1) <> 0,
                                ProjectData.Slabs,
                                ProjectData, aB)


                Pnt.Load = SurfaceCalculations.Y_SurfaceGeneral(Stage,
                                                               Pnt.Position.X,
                                                               msh,
                                                               ProjectData)

                ' Pnt.Eccentricity is passed as ojx, so in three-node mode the upper and lower
                ' nodes sit that far above and below the point's Z.
                Call Me.SetResPointSideResETC(CSL0, Pnt.WaterElevation, aG,
                                              Pnt.Eccentricity,
                                              ProjectData.GeneralInfo,
                                              TEMP_UserCodes,
                                              gamaW, istr, Pnt, Ps)
            Next

        End Sub
        ''' <summary>
        ''' Fills each point's Moment field with drilling-fluid pressure. A head pressure is seeded
        ''' at one end, and the hydrostatic change of the fluid column is added point by point in
        ''' the drilling direction.
        ''' </summary>
        Public Sub CalculateDrillFluidPressure(ByRef RES As StageResult,
                                               ByRef HYDprj As AlignmentModule.Alignment,
                                               ByRef Settings As ProjectInfoHelper.ProjectInfo2,
                                               ByRef gamaW As Double)

            ' in general when pushing along the pipe with drill fluid the pressure is constant

            Dim StartIndex, EndIndex As Integer
            Dim STEP_ As Integer = BinaryResources.GetInt(0)
            StartIndex = BinaryResources.GetInt(0)
            EndIndex = RES.Points.Count - BinaryResources.GetInt(0)

            ' When the drill does not start at min X, the loop runs backwards with STEP_ = -1.
            ' Index i - STEP_ is then always the neighbour handled in the previous iteration.
            If HYDprj.HYDsettings.StartsFromMinX = False Then
                StartIndex = RES.Points.Count - BinaryResources.GetInt(3)
                EndIndex = BinaryResources.GetInt(1)
                STEP_ = -1
            End If


            Dim HeadPressure As Double = HYDprj.HYDsettings.HeadPressure

            ' HeadPressure is rescaled only in the unit system chosen by this comparison, the same
            ' branch that CalculatePushPullThrust marks as kN/m2.
            If Settings.UnitSystem = BinaryResources.GetInt(0) Then
                HeadPressure = HeadPressure * BinaryResources.GetDouble(235)
            End If

            Dim KA As Integer = BinaryResources.GetInt(1)

            If HYDprj.HYDsettings.StartsFromMinX = False Then
                KA = RES.Points.Count - BinaryResources.GetInt(0)
            End If

            ' This seeds the march. It writes the seed point's pressure, which every later point
            ' derives from.
            RES.Points(KA).Moment = HeadPressure

            Dim x As Double

            x = RES.Points(KA).Position.Z

            ' The fluid unit weight is the water unit weight times FluidDensityFactor, so a factor
            ' above one gives a heavier mud column.
            Dim gama_DF As Double = gamaW * Me.FluidDensityFactor

            For i = StartIndex To EndIndex Step STEP_
                ' KA is reused as the index of the previous point. The order matters, because each
                ' point reads a value written in the iteration before it.
                KA = i - STEP_

                ' Moving down adds pressure and moving up removes it. For example, previous Moment
                ' 200, previous Z 5, current Z 3 and gama_DF 12 give 200 + 2 × 12 = 224.
                RES.Points(i).Moment = RES.Points(KA).Moment + (RES.Points(KA).Position.Z - RES.Points(i).Position.Z) * gama_DF

            Next

        End Sub

        ''' <summary>
        ''' Rebuilds ProjectData.LineResults from scratch in two phases. First it creates a
        ''' LineResult for every profile flagged for analysis, then it calculates each one against
        ''' its own profile.
        ''' </summary>
        Public Sub CalculateForHYDfractureProject3D(ByRef ProjectData As CountryLookup.ProjectModel)


            ProjectData.LineResults = New List(Of LineResult)


            ' The counter starts below the first index and advances for every profile, even
            ' skipped ones. This keeps ResultIndex equal to the profile's position in
            ' DamageProfiles, which the second loop uses to look the profile up again.
            Dim StageCounter As Integer = -1


            Dim TEMP_UserCodes As New List(Of EarthPressure.SoilLayer2)

            ' One working copy of the Sleeves soil layers is shared by every line and stage
            ' calculated below.
            EarthPressure.SoilLayer2.CopyArray(ProjectData.Sleeves,
                                               TEMP_UserCodes,
                                               BinaryResources.GetInt(1) <> 0,
                                               BinaryResources.GetInt(0) <> 0)


            Dim res As LineResult

            For Each Prj In ProjectData.DamageProfiles


                StageCounter += BinaryResources.GetInt(0)

                If Prj.HYDsettings.PerformHYDanalysis = True Then
                    '
                    ' Create a stage
                    '

                    res = New LineResult

                    res = Me.SetResultPointsForLineP3(Prj, ProjectData)

                    ' A Nothing result is skipped without being added, so no later index points to
                    ' it.
                    If res Is Nothing Then Continue For

                    res.ResultIndex = StageCounter
                    res.ItemName = Prj.Name

                    Call ProjectData.LineResults.Add(res)
                End If

            Next

            For Each RES In ProjectData.LineResults

                Me.CalculateForHYDfractureStageResultHolderProject3D(RES,
                                                                     ProjectData.DamageProfiles(RES.ResultIndex),
                                                                     ProjectData,
                                                                     TEMP_UserCodes)

            Next
        End Sub
        ''' <summary>
        ''' Builds a LineResult for one alignment. It produces a densified point list, sets the pipe
        ''' or drilling diameter term, and creates one StageResult per active stage through
        ''' SetStageRes.
        ''' </summary>
        Public Function SetResultPointsForLineP3(ByRef Prj As AlignmentModule.Alignment,
                                                 ByRef ProjectData As CountryLookup.ProjectModel) As LineResult

            ' Station X values are set on the alignment before its path point list is generated.
            Prj.SetStationXatPoints()

            Dim RES As New LineResult


            Dim INTRES As New List(Of SlabReinforcement.SlabPoint)


            INTRES = Prj.GenerateFullPathPointListWithElevations(BinaryResources.GetDouble(8))

            Dim NewXdistance As Double
            If INTRES.Count > BinaryResources.GetInt(0) Then

                ' The segments are walked from the end backwards. Points inserted after index i
                ' then cannot shift the segments not yet visited.
                For i = INTRES.Count - BinaryResources.GetInt(3) To BinaryResources.GetInt(1) Step -1

                    Dim dist As Double = GeometryHelpers.Node_Distance(INTRES(i), INTRES(i + BinaryResources.GetInt(0)))

                    NewXdistance = dist

                    ' Only segments longer than BoreholeFactor are subdivided, so BoreholeFactor
                    ' acts as the largest spacing between points.
                    If NewXdistance > Me.BoreholeFactor Then

                        Dim p0, p1 As SlabReinforcement.SlabPoint

                        ' The endpoints are cloned, so the interpolation uses fixed copies while
                        ' new nodes are inserted into INTRES.
                        p0 = INTRES(i).Clone
                        p1 = INTRES(i + BinaryResources.GetInt(0)).Clone

                        ' The quotient is converted to Integer when it is assigned. VB rounds to
                        ' nearest with ties to even, so 3.5 becomes 4 and 2.5 becomes 2, rather
                        ' than truncating.
                        Dim N As Integer = NewXdistance / Me.BoreholeFactor + BinaryResources.GetDouble(9)
                        Dim dx As Double = NewXdistance / N

                        ' Every new node is inserted at the same index just after p0. Inserting
                        ' the farthest node first leaves the new nodes in order of increasing
                        ' distance from p0.
                        For j = N - BinaryResources.GetInt(0) To BinaryResources.GetInt(0) Step -1


                            Dim n0 As New SlabReinforcement.SlabPoint


                            Dim ddist As Double = NewXdistance * j / N
                            ' An interpolation that returns False adds no node, so that segment
                            ' simply ends up with fewer subdivisions.
                            If GeometryHelpers.Find_NodeBetweenNodes3DFull(p0, p1, ddist, n0, BinaryResources.GetInt(0) <> 0) = True Then
                                Call INTRES.Insert(i + BinaryResources.GetInt(0), n0)

                            End If


                        Next

                    End If

                Next

            End If

            ' When the alignment names a utility section, that section's D replaces DiameterDX
            ' before the diameter term is computed.
            Dim DU As PageCache.Entry = PageCache.Entry.ReturnFromTag(ProjectData.PageEntries, Prj.UtilitySectionTag)

            If DU IsNot Nothing Then

                Prj.DiameterDX = DU.Section.D

            End If

            Dim DKR As Double = Prj.DiameterDX * BinaryResources.GetDouble(17) * ProjectData.GeneralInfo.Span
            Dim gamma_steel As Double = BinaryResources.GetDouble(3)

            ' With a drilling diameter present, gamma_steel takes the pipe-based term and DKR is
            ' recomputed from DiameterDXdrilling. Both values then go to SetStageRes.
            If Prj.DiameterDXdrilling > BinaryResources.GetDouble(8) Then

                gamma_steel = DKR
                DKR = Prj.DiameterDXdrilling * BinaryResources.GetDouble(17) * ProjectData.GeneralInfo.Span

            End If

            ' A StageToPerform at or above the threshold selects a single stage, which is still
            ' added only if it is active. Otherwise every active stage up to MaxNumberOfStages
            ' gets its own StageResult, all built from the same INTRES list.
            If Prj.HYDsettings.StageToPerform >= BinaryResources.GetInt(1) Then

                Dim RESres As New StageResult

                Dim Stage As Integer = Prj.HYDsettings.StageToPerform

                If Prj.StageManager.IsActive(Stage) Then

                    RESres = Me.SetStageRes(Stage,
                                            INTRES,
                                            DKR, gamma_steel)

                    RES.RES.Add(RESres)

                End If
            Else

                Dim maxstage As Integer = ProjectData.MaxNumberOfStages()

                For Stage As Integer = BinaryResources.GetInt(1) To maxstage Step BinaryResources.GetInt(0)

                    If Prj.StageManager.IsActive(Stage) Then

                        Dim RESres As New StageResult

                        RESres = Me.SetStageRes(Stage,
                                                INTRES,
                                                DKR, gamma_steel)

                        RES.RES.Add(RESres)

                    End If

                Next

            End If

            Return RES
        End Function
        ''' <summary>
        ''' Runs the fixed per-stage sequence for every StageResult of a line. SetMaxValues comes
        ''' last, so the maxima cover every field the earlier steps wrote.
        ''' </summary>
        Public Sub CalculateForHYDfractureStageResultHolderProject3D(ByRef RES As LineResult,
                                                                     ByRef Prj As AlignmentModule.Alignment,
                                                                     ByRef ProjectData As CountryLookup.ProjectModel,
                                                                     ByRef TEMP_UserCodes As List(Of EarthPressure.SoilLayer2))


            Dim Section As SummaryTableBuilder.DesignSection = ProjectData.DesignSections(BinaryResources.GetInt(1))

            ' Unlike the gamaW used inside CalculateForHYDfractureStageResultP3, this unit weight
            ' includes the Gap factor. It feeds the drilling-fluid pressure march.
            Dim gamaW As Double = Section.Water(BinaryResources.GetInt(1)).Height * ProjectData.GeneralInfo.Gap


            For Each PT In RES.RES

                Me.CalculateForHYDfractureStageResultP3(PT,
                                                        Prj,
                                                        ProjectData,
                                                        TEMP_UserCodes)

                Me.CalculateDrillFluidPressure(PT,
                                               Prj,
                                               ProjectData.GeneralInfo,
                                               gamaW)

                Call Me.CalculateMinDrillingPressures(PT,
                                                      ProjectData.GeneralInfo,
                                                      Prj)

                Me.PerformSettlement3D(PT,
                                       TEMP_UserCodes,
                                       ProjectData,
                                       Prj)

                PT.SetMaxValues()

            Next

        End Sub
        ''' <summary>
        ''' Computes soil pressures, allowable fracture pressure and, depending on the modes, side
        ''' resistance, thrust and installation stresses for every point of one StageResult.
        ''' </summary>
        Public Sub CalculateForHYDfractureStageResultP3(ByRef RES As StageResult,
                                                        ByRef Prj As AlignmentModule.Alignment,
                                                        ByRef ProjectData As CountryLookup.ProjectModel,
                                                        ByRef TEMP_UserCodes As List(Of EarthPressure.SoilLayer2))


            Dim TEMP_UserCodesBIN As New List(Of EarthPressure.SoilLayer2)
            Dim TEMP_UserCodesStrength As New List(Of EarthPressure.SoilLayer2)

            ' Working copies of the soil layers are made here. The strength copy is what the
            ' side-resistance step reads, while the pressure step uses TEMP_UserCodes directly.
            EarthPressure.SoilLayer2.CopyArray(TEMP_UserCodes,
                                               TEMP_UserCodesBIN,
                                               BinaryResources.GetInt(1) <> 0,
                                               BinaryResources.GetInt(0) <> 0)

            EarthPressure.SoilLayer2.CopyArray(TEMP_UserCodes,
                                               TEMP_UserCodesStrength,
                                               BinaryResources.GetInt(1) <> 0,
                                               BinaryResources.GetInt(0) <> 0)


            ' MyN is raised to at least the threshold value, so the boring, water and surface
            ' lookups always receive a usable stage number.
            RES.MyN = Math.Max(RES.MyN, BinaryResources.GetInt(1))


            Dim VA As New SoilCodeDefaults.SoilCodeSet
            Call ProjectData.DesignSections(BinaryResources.GetInt(1)).Return_TempUserCode(BinaryResources.GetInt(1), VA)

            Dim Section As SummaryTableBuilder.DesignSection = ProjectData.DesignSections(BinaryResources.GetInt(1))

            Dim gamaW As Double = Section.Water(BinaryResources.GetInt(1)).Height
            Dim DKR As Double = Prj.DiameterDX * ProjectData.GeneralInfo.Span * BinaryResources.GetDouble(17)

            Dim Stage As Integer = BinaryResources.GetInt(1)
            Dim Ps As SteelBeamXml.SteelBeamSection

            Ps = GetSteelBeamFromSubwayAlignment(Prj,
                                                 ProjectData)

            ' Curve radii and pipe weight are set before the loop, because
            ' SideResistanceIndustryBasicMethod reads INST.Inertia for every point.
            Call Me.SetCurveRadiusValues(RES, ProjectData.GeneralInfo, ProjectData, Prj)


            Call Me.SetPipeWeightAndUpliftsEtc(RES, Prj, ProjectData)


            Dim maxstage As Integer = ProjectData.MaxNumberOfStages()

            ' The first active stage is the only one that gets push/pull thrust below.
            Dim FS_stg As Integer = Prj.ReturnFirstActiveStage(maxstage)

            For Each Pnt In RES.Points


                Dim B As BoringHelpers.Boring = ProjectData.GetBoringAtFEM3D(Pnt.Position.X,
                                                                             Pnt.Position.Y, RES.MyN)


                Dim WEL As Double = ProjectData.GetWaterElevation(Pnt.Position.X,
                                                                  Pnt.Position.Y, RES.MyN,
                                                                  ProjectData.DesignSections(BinaryResources.GetInt(1)))
                ' myd is the water pressure at the point's depth below the water elevation,
                ' clamped so points above water get the lower bound. For example, WEL 10, Z 4,
                ' gamaW 10 and Gap 1 give 6 × 10 = 60 when 6 is above the bound.
                Dim myd As Double = gamaW * Math.Max(BinaryResources.GetDouble(8), WEL - Pnt.Position.Z) * ProjectData.GeneralInfo.Gap

                Dim r0 As Double = BinaryResources.GetDouble(8)

                Pnt.Load = B.Layers(BinaryResources.GetInt(0)).EL

                ' Load ends up as the surface elevation at the point's X and Y. The boring is then
                ' trimmed to that surface, so the layer depths used below start from it.
                Pnt.Load = ProjectData.GetSurfaceElevation(Pnt.Position.X,
                                                           Pnt.Position.Y, RES.MyN)

                Call B.AdjustBoringForSurfaceElevation(Pnt.Load)

                Pnt.WaterElevation = WEL
                Call Me.CalculateHYDpressureDelftOnBoring(B,
                                                          Pnt.Position.Z, WEL, myd, BinaryResources.GetDouble(8), DKR,
                                                          ProjectData.GeneralInfo,
                                                          TEMP_UserCodes, gamaW,
                                                          Stage, Pnt)

                Call Me.SetSurcharges3D(Pnt, RES.MyN,
                                        VA, BinaryResources.GetDouble(1),
                                        ProjectData)

                ' This recomputes Joint for every point of RES on each pass. After the last point,
                ' every point's Joint matches its final Pressure.
                Call Me.SetPallowFrac(RES)

                ' Above this ThrustCalcMode threshold each point also gets resistance nodes. It
                ' uses the strength copy of the soil layers and r0 as the stress offset.
                If Me.ThrustCalcMode > BinaryResources.GetInt(1) Then
                    Call Me.SetResPointSideResETC(B, WEL, r0,
                                                  DKR,
                                                  ProjectData.GeneralInfo,
                                                  TEMP_UserCodesStrength,
                                                  gamaW, Stage, Pnt, Ps)
                End If

            Next
            If Me.ThrustCalcMode > BinaryResources.GetInt(1) Then

                Dim IADD As Boolean

                ' IADD becomes OneWay for CalculatePushPullThrust and picks its marching direction
                ' from StartsFromMinX.
                IADD = (If(Prj.HYDsettings.StartsFromMinX, 1, 0) = BinaryResources.GetInt(1))

                ' Pipe weight is recomputed here only for the weighted methods, so the Inertia
                ' read by the thrust integration reflects PipeWeightMethod.
                If Me.PipeWeightMethod > BinaryResources.GetInt(1) Then
                    Call Me.SetPipeWeightAndUpliftsEtc(RES,
                                                       Prj,
                                                       ProjectData)
                End If

                If FS_stg = RES.MyN Then
                    Call Me.CalculatePushPullThrust(RES, ProjectData.GeneralInfo, IADD)
                End If

            End If

            ' Bending and combined stress run only above the InstallationStressCalculation
            ' threshold and after thrust, which the combined check may read.
            If Me.InstallationStressCalculation > BinaryResources.GetInt(1) Then

                Call Me.PerformBendingAnalysis(RES,
                                               ProjectData.GeneralInfo,
                                               ProjectData,
                                               Prj)

                Call Me.PerformCombinedStressAnalysis(RES,
                                                      ProjectData.GeneralInfo,
                                                      Prj,
                                                      ProjectData, maxstage,
                                                      BinaryResources.GetInt(1) <> 0)

            End If

        End Sub
        Public Sub SetSurcharges3D(ByRef PT As AlignmentPoint,
                                   ByRef MyN As Integer,
                                   ByRef VA As SoilCodeDefaults.SoilCodeSet,
                                   ByRef STP As Double,
                                   ByRef ProjectData As CountryLookup.ProjectModel)

        End Sub
        ''' <summary>
        ''' Sets each point's allowable fracture pressure (Joint) to Pressure divided by the safety
        ''' factor FS. For example, Pressure 300 with FS 1.5 gives 200.
        ''' </summary>
        Public Sub SetPallowFrac(ByRef RES As StageResult)

            For Each S In RES.Points

                S.Joint = S.Pressure / Me.FS

            Next

        End Sub

        ''' <summary>
        ''' Builds the resistance nodes of one point. Each node gets a location tag, the effective
        ''' vertical stress (SafetyMargin) at its elevation, and soil strength and Ko from the layer
        ''' at that elevation. The routine then computes side resistance and the push and torque
        ''' sums.
        ''' </summary>
        Public Sub SetResPointSideResETC(ByRef CSL0 As BoringHelpers.Boring,
                                         ByRef WEL As Double,
                                         ByRef iW As Double,
                                         ByRef ojx As Double,
                                         ByRef Settings As ProjectInfoHelper.ProjectInfo2,
                                         ByRef TEMP_USER_CODES As List(Of EarthPressure.SoilLayer2),
                                         ByRef gamaW As Double,
                                         ByVal Stage As Integer,
                                         ByRef PT As AlignmentPoint,
                                         ByRef Ps As SteelBeamXml.SteelBeamSection)



            ' The node list is replaced on every call, so nodes from an earlier stage or mode are
            ' never mixed in.
            PT.INST.Nodes = New List(Of PileNode)


            Dim TOLR As New List(Of Double)
            Dim LTYP As New List(Of Integer)

            ' TOLR holds node elevations and LTYP the matching Location tags by position.
            ' PointMode 0 gives one node at the axis; the other case gives nodes above the axis,
            ' at it and below it, offset by ojx.
            Select Case Me.PointMode
                Case 0

                    TOLR.Add(PT.Position.Z)
                    LTYP.Add(BinaryResources.GetInt(1))

                Case BinaryResources.GetInt(0)
                    TOLR.Add(PT.Position.Z + ojx) ' war der punkt oberhalb
                    LTYP.Add(BinaryResources.GetInt(0))
                    TOLR.Add(PT.Position.Z)
                    LTYP.Add(BinaryResources.GetInt(1))
                    TOLR.Add(PT.Position.Z - ojx) ' is the point below-spitzendruck siehe Herrenknecht handbuch-
                    LTYP.Add(BinaryResources.GetInt(3))
            End Select
            Dim INDEX As Integer = -1
            For Each loc As Double In TOLR
                INDEX += BinaryResources.GetInt(0)

                Dim Pts As New PileNode

                Pts.Location = LTYP(INDEX)

                Dim jg As Double


                ' Water pressure at the node elevation, clamped so a node above water gets the
                ' lower bound instead of a negative value.
                jg = Math.Max(WEL - loc, BinaryResources.GetDouble(8)) * gamaW * Settings.Gap

                ' The base stress returned by SVE_BASE_BORING is offset by iW before it is stored
                ' as SafetyMargin, which the resistance formulas use as the normal stress.
                Pts.SafetyMargin = SurfaceCalculations.SVE_BASE_BORING(loc,
                                                                       WEL, jg,
                                                                       CSL0,
                                                                       BinaryResources.GetInt(0) <> 0,
                                                                       TEMP_USER_CODES,
                                                                       Settings,
                                                                       gamaW) + iW ' DETERMINE BASE

                ' DETERMINE UNLOADING

                Dim C As Integer = CSL0.LayerIndexAtEL(loc)

                ' Only a layer index above the threshold copies strength and Ko. Otherwise Limits
                ' and EarthCoefficient keep their PileNode defaults.
                If C > BinaryResources.GetInt(1) Then ' EL IS INSIDE BORING DEPTH

                    TEMP_USER_CODES(CSL0.Layers(C).SoilTypeIndex).CopyTo(Pts.Limits,
                                                                     BinaryResources.GetInt(1) <> 0,
                                                                     BinaryResources.GetInt(1) <> 0)

                    ' The same Limits object is both source and target, so the undrained
                    ' adjustment for this stage changes the node's copied soil values in place.
                    Call UnitConversions.AdjustSoilForUndrainedState(Stage,
                                                                     Pts.Limits,
                                                                     Pts.Limits)
                    Pts.EarthCoefficient = CSL0.Layers(C).Ko
                End If


                PT.INST.Nodes.Add(Pts)

            Next

            ' Both steps read the nodes built above. CalculateTorquesPushEtc needs Thickness and
            ' Diameter from SetResPointSideResistances, so the order cannot be swapped.
            Call Me.SetResPointSideResistances(PT, Settings,
                                               Me.ThrustCalcMode, Ps)

            Call Me.CalculateTorquesPushEtc(PT)

        End Sub
        ''' <summary>
        ''' Fills Depth (normal stress), Diameter and Thickness on each node of a point. The
        ''' formulas depend on ThrustCalcMode and TopArchingMode. The first ThrustCalcMode range
        ''' returns early; the other handled mode falls through to the shared loop at the end.
        ''' </summary>
        Public Sub SetResPointSideResistances(ByRef PT As AlignmentPoint,
                                              ByRef Settings As ProjectInfoHelper.ProjectInfo2,
                                              ByRef ThrustCalcMode As Integer,
                                              ByRef Ps As SteelBeamXml.SteelBeamSection)



            Dim FF As Double = BinaryResources.GetDouble(9) ' POINT Q smooth

            ' FF scales cohesion into adhesion. It stays at its default unless AdhesionMode
            ' selects AdhesionPercent, which is divided by the same constant used to turn
            ' DeltaPercent into DL.
            If Me.AdhesionMode = BinaryResources.GetInt(0) Then FF = Me.AdhesionPercent / BinaryResources.GetDouble(88)
            Dim DL As Double = Me.DeltaPercent / BinaryResources.GetDouble(88)


            ' Select Case uses the first matching case, so a mode inside the first range never
            ' reaches the later case, even when values overlap.
            Select Case ThrustCalcMode
                Case 0 To BinaryResources.GetInt(0) ' undrained

                    Select Case Me.TopArchingMode
                        Case 0
                            For Each Pnt In PT.INST.Nodes

                                Pnt.Depth = Pnt.SafetyMargin
                                ' Diameter is adhesion plus wall friction σ·DL·tanφ scaled by Ko.
                                ' Thickness adds the unscaled friction term and a further term for
                                ' the point's Yield angle.
                                Pnt.Diameter = Settings.Offset * Pnt.Limits.Cohesion * FF + Pnt.SafetyMargin * DL * Math.Tan(GeometryHelpers.ToRadians(Pnt.Limits.FrictionAngle)) * Pnt.EarthCoefficient
                                Pnt.Thickness = Settings.Offset * Pnt.Limits.Cohesion * FF + Pnt.SafetyMargin * DL * Math.Tan(GeometryHelpers.ToRadians(Pnt.Limits.FrictionAngle)) + Pnt.SafetyMargin * DL * Math.Abs(Math.Sin(PT.INST.Yield)) * Pnt.EarthCoefficient

                            Next

                            Return
                        Case BinaryResources.GetInt(0) ' astm arching
                            For Each Pnt In PT.INST.Nodes

                                ' HaP is the cover from the surface elevation held in Load down to
                                ' the point, plus PT.Mass.
                                Dim HaP As Double = PT.Load - PT.Position.Z + PT.Mass

                                Dim kA As Double = ASTM_F1962_kArching(Pnt.Limits, HaP, DL, Settings, BinaryResources.GetDouble(11) * PT.Mass)

                                Pnt.Depth = kA * Pnt.SafetyMargin
                                Pnt.Diameter = Settings.Offset * Pnt.Limits.Cohesion * FF + Pnt.SafetyMargin * kA
                                Pnt.Thickness = Settings.Offset * Pnt.Limits.Cohesion * FF + Pnt.SafetyMargin * kA

                            Next

                            Return
                        Case Else
                            ' Any other TopArchingMode returns with the nodes untouched, so they
                            ' keep only what SetResPointSideResETC set.
                            Return
                    End Select

                Case BinaryResources.GetInt(3)

                Case Else
                    Return
            End Select

            ' Shared path for the remaining mode. Depth comes from Ko (no arching) or from
            ' kArching, and Thickness then comes from the industry method with Depth as q. With
            ' any other TopArchingMode, Depth keeps its earlier value.
            For Each Pnt In PT.INST.Nodes

                Select Case Me.TopArchingMode
                    Case 0

                        Pnt.Depth = BinaryResources.GetDouble(17) * (Pnt.SafetyMargin * (BinaryResources.GetDouble(9) + Pnt.EarthCoefficient))

                    Case BinaryResources.GetInt(0) ' astm arching

                        Dim HaP As Double = PT.Load - PT.Position.Z + PT.Mass

                        Dim kA As Double = ASTM_F1962_kArching(Pnt.Limits, HaP, DL, Settings, BinaryResources.GetDouble(11) * PT.Mass)

                        Pnt.Depth = kA * Pnt.SafetyMargin

                End Select

                Pnt.Thickness = SideResistanceIndustryBasicMethod(PT, Ps, Settings, Pnt.Depth)

                ' Diameter is given the same value as Thickness, so both weightings in
                ' CalculateTorquesPushEtc use one resistance.
                Pnt.Diameter = Pnt.Thickness

            Next

        End Sub

        ''' <summary>
        ''' Returns an arching factor from the friction angle, cover depth h, wall friction DL and
        ''' the width term LL. Covers at or below the threshold return the threshold value itself.
        ''' The result has the form (constant − e^thr) divided by a multiple of Ka·h/LL·tan(btha/…),
        ''' with thr built from the same Ka·h/LL ratio.
        ''' </summary>
        Public Function ASTM_F1962_kArching(ByRef P As EarthPressure.SoilLayer2,
                                            ByRef h As Double,
                                            ByRef DL As Double,
                                            ByRef Settings As ProjectInfoHelper.ProjectInfo2,
                                            ByRef LL As Double) As Double

            ' SOURCE by Hanle, 1994. Estimatic of buried pipe live loads.


            If h <= BinaryResources.GetDouble(8) Then Return BinaryResources.GetDouble(8)

            Dim fi As Double = GeometryHelpers.ToRadians(P.FrictionAngle)
            Dim gma As Double = LL


            Dim Ka As Double = EarthPressure.Rankine_Ka(fi)
            ' ASSUME AS VERTICAL WALLS EVEN IF SUCHAVERTICAL YIELD SURFACE CONDITIONS DO NOT OCCUR IN NATURE

            Dim btha As Double = Math.Atan(DL * Math.Tan(fi)) ' wall shaer resistance

            Dim thr As Double = BinaryResources.GetDouble(192) * Ka * h / gma * Math.Tan(btha / BinaryResources.GetDouble(11))

            Return (BinaryResources.GetDouble(9) - Math.Exp(thr)) / (BinaryResources.GetDouble(11) * (Ka * h / gma) * Math.Tan(btha / BinaryResources.GetDouble(11)))

        End Function

        ''' <summary>
        ''' Spreads sharedTotal over the nodes and sums it into push (Cost) and torque (Area).
        ''' </summary>
        Public Sub CalculateTorquesPushEtc(ByRef PT As AlignmentPoint)

            ' Both totals are reset before the early exits, so a point without nodes never keeps
            ' values from an earlier stage.
            PT.INST.Area = BinaryResources.GetDouble(8)
            PT.INST.Cost = BinaryResources.GetDouble(8)

            If PT.INST.Nodes Is Nothing Then Exit Sub
            If PT.INST.Nodes.Count = 0 Then Exit Sub


            Dim d1H As New List(Of Double)

            Dim d2H As New List(Of Double)
            Dim FL As New List(Of Double)
            Dim INDEXtr As New List(Of Integer)
            ' With the first node count, both entries point at one node and swap the d1H and d2H
            ' weights, so its Diameter and Thickness each count once. With the second count, each
            ' node is weighted by its Location tag. Any other count leaves the lists empty, and
            ' both totals stay at their reset value.
            If PT.INST.Nodes.Count = BinaryResources.GetInt(0) Then ' old method
                d1H.Add(BinaryResources.GetDouble(11))
                d2H.Add(BinaryResources.GetDouble(8))
                FL.Add(BinaryResources.GetDouble(9))
                INDEXtr.Add(BinaryResources.GetInt(1))
                d1H.Add(BinaryResources.GetDouble(8))
                d2H.Add(BinaryResources.GetDouble(11))
                FL.Add(BinaryResources.GetDouble(9))
                INDEXtr.Add(BinaryResources.GetInt(1))
            ElseIf PT.INST.Nodes.Count = BinaryResources.GetInt(2) Then ' lower
                Dim IC As Integer = -1

                For Each Pnt In PT.INST.Nodes
                    IC += BinaryResources.GetInt(0)
                    INDEXtr.Add(IC)
                    Select Case Pnt.Location
                        Case 0
                            d1H.Add(BinaryResources.GetDouble(11))
                            d2H.Add(BinaryResources.GetDouble(8))
                            FL.Add(BinaryResources.GetDouble(11))
                        Case Else
                            d1H.Add(BinaryResources.GetDouble(8))
                            d2H.Add(BinaryResources.GetDouble(9))
                            FL.Add(BinaryResources.GetDouble(9))
                    End Select
                Next
            End If

            Dim FLsum As Double = BinaryResources.GetDouble(8)
            For Each L In FL
                FLsum += L
            Next

            Dim RT As Double = BinaryResources.GetDouble(8)
            Dim lT As Double = BinaryResources.GetDouble(8)
            Dim D As Double = BinaryResources.GetDouble(8)
            ' The nodes share sharedTotal in proportion to their FL weights, so the shares ds always add
            ' up to sharedTotal.
            Dim sharedTotal As Double = PT.Eccentricity * BinaryResources.GetDouble(10) * BinaryResources.GetDouble(11)
            For j = BinaryResources.GetInt(1) To INDEXtr.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)


                Dim ijk As Integer = INDEXtr(j)
                Dim ds As Double = sharedTotal * FL(j) / FLsum

                ' D mixes the node's Thickness and Diameter through the entry's weights. INDEXtr
                ' maps each entry back to its node.
                D = PT.INST.Nodes(ijk).Thickness * d2H(j) + PT.INST.Nodes(ijk).Diameter * d1H(j)


                lT += D * (ds)

                ' Torque is push times PT.Mass as the lever arm. For example, D = 10 and 5 with ds
                ' = 4 and 2 give Cost 50, and Mass 0.5 gives Area 25.
                RT += D * (ds) * PT.Mass

            Next


            PT.INST.Area = RT
            PT.INST.Cost = lT

        End Sub

        ''' <summary>
        ''' Integrates thrust along the points into INST.Diameter. Each point adds the previous
        ''' total, a segment term from both points' Cost, optional fluid drag and hydrokinetic
        ''' terms, and an optional slope term from pipe weight.
        ''' </summary>
        Public Sub CalculatePushPullThrust(ByRef RES As StageResult,
                                           ByRef Settings As ProjectInfoHelper.ProjectInfo2,
                                           Optional ByVal OneWay As Boolean = False)

            ' AUTOMATICALLY CALCULATES THRUST FORCES ALONG THE PIPE - DIRECTION IS PLUS IF MOVING FORWARDS (1 IS FIRST)

            Dim LastID As Integer = RES.Points.Count - BinaryResources.GetInt(0)
            Dim P0ID As Integer = BinaryResources.GetInt(0)

            Dim P1ID As Integer = LastID
            Dim STP As Integer = BinaryResources.GetInt(0)

            ' With OneWay False the march runs from the last end backwards with STP = -1. Index i
            ' - STP is always the point finished one step earlier.
            If OneWay = False Then
                P0ID = LastID - BinaryResources.GetInt(0)
                P1ID = BinaryResources.GetInt(1)
                STP = -1
            End If

            ' Totals are cleared first because each step adds onto the previous point's Diameter,
            ' and a stale value would carry along the whole line.
            For Each PT In RES.Points

                PT.INST.Diameter = BinaryResources.GetDouble(8)
                PT.INST.OffsetY = BinaryResources.GetDouble(8)


            Next

            Dim fluidDragStress As Double = Me.ConvertFluidDragToStressUnits(Settings,
                                                                  Me.FluidDragResistance)


            For i As Integer = P0ID To P1ID Step STP


                Dim P0 As AlignmentPoint = RES.Points(i - STP)
                Dim P1 As AlignmentPoint = RES.Points(i)


                Dim DX As Double = GeometryHelpers.Node_Distance(P0.Position, P1.Position)

                ' The segment term uses the Cost values at both ends of the segment, times DX and
                ' a constant.
                P1.INST.Diameter = P0.INST.Diameter + DX * BinaryResources.GetDouble(17) * (P0.INST.Cost + P1.INST.Cost)

                ' The hydrokinetic term is also inside this mode check, so it is added only when
                ' KineticDragCalculationMode is above the threshold.
                If Me.KineticDragCalculationMode > BinaryResources.GetInt(1) Then

                    Select Case Me.KineticDragCalculationMode

                        Case BinaryResources.GetInt(0)


                            ' Drag per length comes from the previous point's Mass and the drag
                            ' stress converted to project units, and is then added over the
                            ' segment length.
                            P1.INST.OffsetY = BinaryResources.GetDouble(397) * P0.Mass * fluidDragStress

                            P1.INST.Diameter += DX * P1.INST.OffsetY

                    End Select

                    Dim hydrokineticPressure As Double = BinaryResources.GetDouble(8)


                    Select Case Me.HydrokineticCalcMode
                        Case 0

                            hydrokineticPressure = BinaryResources.GetDouble(2806)
                            If Settings.UnitSystem > BinaryResources.GetInt(0) Then

                                hydrokineticPressure = BinaryResources.GetDouble(89) * UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(3), Settings.Grade)

                            End If


                        Case BinaryResources.GetInt(0)

                            hydrokineticPressure = Me.FluidHydrokineticPressure
                            If Settings.UnitSystem > BinaryResources.GetInt(0) Then

                                ' Other unit systems use the given value as it is.
                                hydrokineticPressure = Me.FluidHydrokineticPressure

                            Else ' converts to kN/m2
                                hydrokineticPressure = hydrokineticPressure * BinaryResources.GetDouble(235)

                            End If

                    End Select


                    ' The hydrokinetic pressure acts on a term built from the difference between
                    ' powers of P1.Mass and P1.Eccentricity. It is added once per point rather
                    ' than per length.
                    P1.INST.Height =
                        hydrokineticPressure * BinaryResources.GetDouble(10) * (Math.Pow(P1.Mass, BinaryResources.GetDouble(11)) - Math.Pow(P1.Eccentricity, BinaryResources.GetDouble(11))) / BinaryResources.GetDouble(11)

                    P1.INST.Diameter += P1.INST.Height

                End If

                If Me.PipeWeightMethod > BinaryResources.GetInt(1) Then

                    ' The slope term is positive when P1 is higher than P0 and negative when it is
                    ' lower. For example, DX 10, a rise of 1 and Inertia 2 give 10 × 2 × 0.1
                    ' = 2.0.
                    P1.INST.Compliance = DX * P1.INST.Inertia * ((P1.Position.Z - P0.Position.Z) / DX)

                    P1.INST.Diameter += P1.INST.Compliance

                End If

            Next

        End Sub
        ''' <summary>
        ''' Returns the drag resistance unchanged above the unit-system threshold. Otherwise it
        ''' scales it by a ratio of two constants into stress units.
        ''' </summary>
        Public Function ConvertFluidDragToStressUnits(ByRef Settings As ProjectInfoHelper.ProjectInfo2,
                                                      ByRef FluidDragResistance As Double) As Double
            ' converts to whatever units is used except kN_m2
            If Settings.UnitSystem > BinaryResources.GetInt(0) Then

                Return FluidDragResistance

            Else

                Return FluidDragResistance * BinaryResources.GetDouble(305) / BinaryResources.GetDouble(86) ' kN/m2

            End If
        End Function

        ''' <summary>
        ''' Computes one net pipe weight per length and stores it as INST.Inertia on every point.
        ''' The pipe's own weight comes from the utility section or the first construction section's
        ''' tunnel section; fill is then added and buoyancy subtracted according to the two method
        ''' fields.
        ''' </summary>
        Public Sub SetPipeWeightAndUpliftsEtc(ByRef RES As StageResult,
                                              ByRef HYDprj As AlignmentModule.Alignment,
                                              ByRef ProjectData As CountryLookup.ProjectModel)

            ' If the project already exists, no trouble
            ' If Not, Try to figure out the diameter
            Dim PIPEWEIGHT As Double = BinaryResources.GetDouble(8)
            Dim PIPEWEIGHT_Invert As Double = BinaryResources.GetDouble(8)
            Dim PIPEWEIGHT_FULL_Invert As Double = BinaryResources.GetDouble(8)


            Dim Section As SummaryTableBuilder.DesignSection = ProjectData.DesignSections(BinaryResources.GetInt(1))

            Dim gamaW As Double = Section.Water(BinaryResources.GetInt(1)).Height * ProjectData.GeneralInfo.Gap
            Dim gamaW_Eff As Double = gamaW * Me.FluidDensityFactor


            Dim DU As PageCache.Entry
            DU = PageCache.Entry.ReturnFromTag(ProjectData.PageEntries,
                                               HYDprj.UtilitySectionTag)
            If DU IsNot Nothing Then

                PIPEWEIGHT = DU.ReturnWeight(ProjectData)

                Dim DL As Double = DU.Section.D
                Dim TSL As Double = DU.Section.tP

                ' The full area uses the outer diameter D. The inner area uses D reduced by a
                ' multiple of the wall thickness tP. Both are scaled by Span.
                Dim WSR As Double = DL ^ BinaryResources.GetDouble(11)

                PIPEWEIGHT_FULL_Invert = BinaryResources.GetDouble(10) * WSR / BinaryResources.GetDouble(15) * (ProjectData.GeneralInfo.Span ^ BinaryResources.GetDouble(11))

                Dim DLi As Double = DL - BinaryResources.GetDouble(11) * TSL

                PIPEWEIGHT_Invert = BinaryResources.GetDouble(10) * DLi ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15) * (ProjectData.GeneralInfo.Span ^ BinaryResources.GetDouble(11))

            ElseIf HYDprj.ConstructionSections.Count > BinaryResources.GetInt(1) Then

                Dim TUS As TunnelData.TunnelSection = TunnelData.TunnelSection.ReturnBasedOnTag(HYDprj.ConstructionSections(BinaryResources.GetInt(1)).TUNNEL_SECTION_TAG,
                                                                                               ProjectData.Stages2)
                If TUS IsNot Nothing Then

                    PIPEWEIGHT = TUS.ReturnTotalWeigth(ProjectData.LiningSections)

                    Dim Ax As Double = TUS.ReturnCrossSectionArea(ProjectData.LiningSections)
                    PIPEWEIGHT_Invert = TUS.ReturnOpeningArea(ProjectData.LiningSections)

                    PIPEWEIGHT_FULL_Invert = TUS.ReturnFullArea(ProjectData.LiningSections)

                End If

            End If


            ' Method 0 ignores the weight, 1 adds a full water fill, and 3 adds a
            ' PipePercentFilled share. Any other value keeps the bare weight. For example, weight
            ' 5, gamaW 10 and inner area 0.3 under method 1 give 8.
            Select Case Me.PipeWeightMethod

                Case 0
                    PIPEWEIGHT = BinaryResources.GetDouble(8)

                Case 1
                    PIPEWEIGHT += gamaW * PIPEWEIGHT_Invert

                Case 3
                    PIPEWEIGHT += gamaW * PIPEWEIGHT_Invert * Me.PipePercentFilled / BinaryResources.GetDouble(88)

            End Select


            ' Uplift subtracts the displaced volume times water (1) or drilling fluid (2).
            ' Continuing the example, full area 0.5 with method 1 gives 8 − 5 = 3.
            Select Case Me.PipeUpliftMethod

                Case 1
                    PIPEWEIGHT -= gamaW * PIPEWEIGHT_FULL_Invert

                Case 2
                    PIPEWEIGHT -= gamaW_Eff * PIPEWEIGHT_FULL_Invert

            End Select

            ' The net weight is clamped to the lower bound, so strong buoyancy never yields a
            ' weight below it.
            PIPEWEIGHT = Math.Max(PIPEWEIGHT, BinaryResources.GetDouble(8))

            For Each PT In RES.Points
                PT.INST.Inertia = PIPEWEIGHT
            Next


        End Sub

        ''' <summary>
        ''' Returns the steel pipe section used for curved-section stresses. It is taken from the
        ''' utility section (with E and Fy filled from the first steel entry when they equal the
        ''' default), from the tunnel lining, or built from DiameterDX and a default wall thickness.
        ''' </summary>
        Public Function GetSteelBeamFromSubwayAlignment(ByRef Prj As AlignmentModule.Alignment,
                                                        ByRef ProjectData As CountryLookup.ProjectModel) As SteelBeamXml.SteelBeamSection


            Dim Ps As SteelBeamXml.SteelBeamSection = Nothing
            Ps.D = Prj.DiameterDX

            Dim DU As PageCache.Entry
            DU = PageCache.Entry.ReturnFromTag(ProjectData.PageEntries,
                                               Prj.UtilitySectionTag)
            If DU IsNot Nothing Then

                Ps = DU.Section

                If Ps.E = BinaryResources.GetDouble(8) Then
                    Ps.E = ProjectData.Steel(BinaryResources.GetInt(1)).E
                End If


                If Ps.Fy = BinaryResources.GetDouble(8) Then
                    Ps.Fy = ProjectData.Steel(BinaryResources.GetInt(1)).Ft(BinaryResources.GetInt(1))
                End If

            ElseIf Prj.ConstructionSections.Count > BinaryResources.GetInt(1) AndAlso
                   TunnelData.TunnelSection.ReturnBasedOnTag(Prj.ConstructionSections(BinaryResources.GetInt(1)).TUNNEL_SECTION_TAG,
                                                             ProjectData.Stages2) IsNot Nothing Then

                Dim PIPE As TunnelData.TunnelSection = TunnelData.TunnelSection.ReturnBasedOnTag(Prj.ConstructionSections(BinaryResources.GetInt(1)).TUNNEL_SECTION_TAG,
                                                                                                ProjectData.Stages2)

                Dim DL As Double = PIPE.Radius
                Dim TSL As Double = PIPE.ReturnThickness(ProjectData.LiningSections)
                Dim pipeDesignation As String = SteelBeamXml.ConstructPipeDesignation(ProjectData.GeneralInfo, DL * BinaryResources.GetDouble(11), TSL)

                Dim H As SteelBeamXml.SteelBeamSection = ProjectData.LiningSections(PIPE.LiningId_final).getSteelSection()
                Dim FTt, Ett As Double

                FTt = H.Fy
                Ett = H.E

                ' Fy and E are read from the lining before PipeSectionEnter fills Ps and are
                ' assigned after it, so the returned section carries the lining's material values.
                SteelBeamXml.PipeSectionEnter(pipeDesignation, BinaryResources.GetInt(1) <> 0, Ps, ProjectData.GeneralInfo)

                Ps.Fy = FTt
                Ps.E = Ett

            Else


                ' The default wall thickness depends on the unit system and is scaled by
                ' GeneralInfo.Scale in the non-default systems.
                Dim pipeDesignation As String = SteelBeamXml.ConstructPipeDesignation(ProjectData.GeneralInfo, Ps.D,
                                                                           If(ProjectData.GeneralInfo.UnitSystem > BinaryResources.GetInt(0),
                                                                              BinaryResources.GetDouble(241) * ProjectData.GeneralInfo.Scale,
                                                                              BinaryResources.GetDouble(491)))

                Dim FTt, Ett As Double

                FTt = ProjectData.Steel(BinaryResources.GetInt(1)).Ft(BinaryResources.GetInt(1))
                Ett = ProjectData.Steel(BinaryResources.GetInt(1)).E

                SteelBeamXml.PipeSectionEnter(pipeDesignation, BinaryResources.GetInt(1) <> 0, Ps, ProjectData.GeneralInfo)

                Ps.Fy = FTt
                Ps.E = Ett

            End If

            Return Ps
        End Function

        ''' <summary>
        ''' Returns side resistance per length from pipe friction. Straight or out-of-range lengths
        ''' use pipe weight times DL·tanφ. Otherwise the normal stress from
        ''' NormalStressCurvedSection is used, with q feeding its soil-friction input.
        ''' </summary>
        Public Function SideResistanceIndustryBasicMethod(ByRef PT As AlignmentPoint,
                                                          ByRef Ps As SteelBeamXml.SteelBeamSection,
                                                          ByRef Settings As ProjectInfoHelper.ProjectInfo2,
                                                          ByRef q As Double) As Double


            Dim FY As Double = BinaryResources.GetDouble(236)
            Dim DL As Double = Me.DeltaPercent / BinaryResources.GetDouble(88)

            Dim EI As Double
            EI = Ps.E * Settings.Ratio * (Settings.Scale ^ BinaryResources.GetDouble(11))


            Dim f As Double = BinaryResources.GetDouble(9)

            Dim raz As Double = Ps.tP * Settings.Span

            ' Or evaluates both sides. A Length equal to the default or above the FY limit takes
            ' the straight-pipe result, and q is then not used at all.
            If PT.INST.Length = BinaryResources.GetDouble(8) Or PT.INST.Length > FY Then
                Return PT.INST.Inertia * DL * Math.Tan(GeometryHelpers.ToRadians(PT.FrictionRatio))
            End If
            Dim dωnx As Double = q * DL * Math.Tan(GeometryHelpers.ToRadians(PT.FrictionRatio))

            ' The curved-section call receives bending stiffness EI, a scaled PT.Mass,
            ' wall-thickness term raz, the soil-friction term from q and the pipe weight. Its
            ' result is made positive before the friction factor is applied.
            Dim HII As Double = NormalStressCurvedSection(PT.INST.Length,
                                                          PT.INST.Yield,
                                                          EI,
                                                          PT.Mass * BinaryResources.GetDouble(11),
                                                          raz,
                                                          f,
                                                          dωnx,
                                                          PT.INST.Inertia)

            'Now calculate dw_s
            Return BinaryResources.GetDouble(11) * Math.Abs(HII) * DL * Math.Tan(GeometryHelpers.ToRadians(PT.FrictionRatio))


        End Function


    End Class


End Module
