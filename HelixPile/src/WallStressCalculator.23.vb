Imports System.Drawing.Drawing2D

Partial Module WallStressCalculator
    ''' <summary>
    ''' Re-optimizes the outline reinforcement at two solver nodes. It cuts one section at
    ''' TopLocation's elevation plus a resource offset and another at BottomLocation's elevation. It
    ''' then takes the moment magnitude and pressure from the solver at the given stations and hands
    ''' the sections to ShearCalculator.OptimizeConcreteSection. Optimized layers are written into
    ''' _ReinforcementSet at the reinforcement indices that RT_Wall_GetSlabAtZ reported for each
    ''' face. The result is then cloned into TheDsg at the same indices.
    ''' </summary>
    Public Function OptimizeReinforcementBasedOnPoint(ByRef TheSolution As WallAnalysis.WallSolver, ByRef TheDesignSection As SummaryTableBuilder.DesignSection, ByRef _ReinforcementSet As WallData, ByRef MyWall As WallDesign.Wall, ByRef TopLocation As Integer, ByRef TopWallStation As Integer, ByRef BottomLocation As Integer, ByRef BottomWallStation As Integer, ByVal TheSettings As RedesignHelpers.RedesignSettings, ByRef TheProject As CountryLookup.ProjectModel, ByRef TheDsg As WallData)
        Dim StressStrainError As Boolean = False
        'need to opt for the top location
        Dim T_SlabReinfArrangements As New SectionModule.ConcreteSection(0)
        SlabReportHelpers.SlabResetReinforcementLayers(T_SlabReinfArrangements, 0, 0)
        Dim Fc As Double, Fr As Double, Ec As Double, Es As Double
        Dim TopSlabReinfIndex As Integer, TopValue As Integer
        ' Concrete and rebar values come from the project tables by the set's material indices,
        ' while Es comes from the first Steel entry.
        Fc = TheProject.Concrete(_ReinforcementSet.ConcMatIndex).CompressiveStrength
        Fr = TheProject.RebarSteel(_ReinforcementSet.ConcSteelIndex).BaseStrength
        Ec = TheProject.Concrete(_ReinforcementSet.ConcMatIndex).ElasticModulus
        Es = TheProject.Steel(0).ElasticModulus
        ' TopSlabReinfIndex receives the reinforcement behind the RStop face, or -1 when it is
        ' unused, and TopValue receives the one behind RSbot; these indices decide where results
        ' are written back.
        RT_Wall_GetSlabAtZ(_ReinforcementSet, TheSolution.RES.EL(TopLocation) + BinaryResources.GetDouble(240), T_SlabReinfArrangements, TheDesignSection.ProjectInfo.UnitSystem, Fc, Fr, Ec, Es, TheDesignSection.ProjectInfo, TopSlabReinfIndex, TopValue)
        Dim T2_SlabReinfArrangements As New SectionModule.ConcreteSection(0)
        SlabReportHelpers.SlabResetReinforcementLayers(T2_SlabReinfArrangements, 0, 0)
        Dim BottomSlabReinfIndex As Integer, BottomValue As Integer
        ' Bottom cut at the node's own elevation, with its own pair of face indices.
        RT_Wall_GetSlabAtZ(_ReinforcementSet, TheSolution.RES.EL(BottomLocation), T2_SlabReinfArrangements, TheDesignSection.ProjectInfo.UnitSystem, Fc, Fr, Ec, Es, TheDesignSection.ProjectInfo, BottomSlabReinfIndex, BottomValue)
        Dim _DesignSection As New SteelBeamXml.BeamCheckData
        Dim PuMu(0) As BeamLoadFunctions.BeamLoad, PuMu2(0) As BeamLoadFunctions.BeamLoad, FieldStress(0) As Double, FieldStress2(0) As Double
        Dim _Updated As Boolean
        Dim _Fb = SlabDesign.MaterialCodes(TheDesignSection.ConcCodeIndex).AllowBending
        ' Field stress factor for each station, passed alongside the single load case.
        FieldStress(0) = TheDesignSection.ReturnWallFS_STR(TopWallStation)
        FieldStress2(0) = TheDesignSection.ReturnWallFS_STR(BottomWallStation)
        ' Moment is taken as a magnitude; the axial force is the solver's pressure at the same
        ' node and station.
        PuMu(0).MomentX = (Math.Abs(TheSolution.RES.Moment(TopLocation, TopWallStation)))
        PuMu(0).AxialForce = (TheSolution.RES.Pressure(TopLocation, TopWallStation))
        PuMu2(0).MomentX = (Math.Abs(TheSolution.RES.Moment(BottomLocation, BottomWallStation)))
        PuMu2(0).AxialForce = (TheSolution.RES.Pressure(BottomLocation, BottomWallStation))
        _DesignSection.Kx = (BinaryResources.GetDouble(9))
        _DesignSection.Ky = (BinaryResources.GetDouble(9))
        _DesignSection.FlexuralCapacity = (BinaryResources.GetDouble(9))
        _DesignSection.ShearCapacity = (BinaryResources.GetDouble(9))
        _DesignSection.Eccentricity = (BinaryResources.GetDouble(9))
        _DesignSection.AppliedLoad = (BinaryResources.GetDouble(198))
        _DesignSection.PhiFactor = (0.0#)
        _DesignSection.Lx = (BinaryResources.GetDouble(9))
        _DesignSection.Ly = (0.0#)
        _DesignSection.Lb = (0.0#)
        _DesignSection.IsSwayFrame = False
        ' T_SlabReinf_Original and T2_SlabReinf_Original are the sections handed to the optimizer
        ' and the source of the layers written back.
        Dim T_SlabReinf_Original As New SectionModule.ConcreteSection(0)
        Dim T2_SlabReinf_Original As New SectionModule.ConcreteSection(0)
        T_SlabReinfArrangements.Copy(T_SlabReinf_Original)
        T_SlabReinfArrangements.Copy(T2_SlabReinf_Original)
        Dim dsg As New ShearDesign.ShearCalculator
        Dim DeviationMinBar As Double
        ' A named minimum bar is re-read from the rebar catalog by name, and its diameter becomes
        ' the lower limit; with no name, the limit stays 0.
        If TheDesignSection.AnalysisSettings.WL_MinBar.Name IsNot Nothing Then
            TheDesignSection.AnalysisSettings.WL_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), TheDesignSection.AnalysisSettings.WL_MinBar.Name)
            DeviationMinBar = TheDesignSection.AnalysisSettings.WL_MinBar.Diameter
        End If
        Dim DeviationMaxBar As Double
        If TheDesignSection.AnalysisSettings.WL_MaxBar.Name IsNot Nothing Then
            TheDesignSection.AnalysisSettings.WL_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), TheDesignSection.AnalysisSettings.WL_MaxBar.Name)
            DeviationMaxBar = TheDesignSection.AnalysisSettings.WL_MaxBar.Diameter
        End If
        ' When no maximum comes from the settings, the largest diameter in the catalog is used.
        If DeviationMaxBar = 0.0# Then
            For Each bRebar As SlabDesign.Rebar In CountryLookup.Rebars()
                DeviationMaxBar = Math.Max(DeviationMaxBar, bRebar.Diameter)
            Next
        End If
        Dim Msg As String = ""
        Dim OpTop As Boolean = False
        Dim OpBottom As Boolean = False
        ' The top face is optimized only when RT_Wall_GetSlabAtZ found a used reinforcement for it
        ' and the moment is greater than zero.
        If TopSlabReinfIndex >= 0 Then
            If PuMu(0).MomentX > 0.0# Then
                ' Msg labels the run with the node elevation rounded to a resource number of
                ' decimals and is passed to the optimizer.
                Msg = "OptimizeLoc top" & Math.Round(TheSolution.RES.EL(TopLocation), BinaryResources.GetInt(2))
                OpTop = dsg.OptimizeConcreteSection(T_SlabReinf_Original, False, SlabDesign.MaterialCodes(TheDesignSection.ConcCodeIndex), TheDesignSection.ConcCodeIndex, StressStrainError, TheDesignSection.ProjectInfo, 0.0#, False, FieldStress, PuMu, DeviationMinBar, DeviationMaxBar, TheProject.RebarSteel, TheProject.Concrete, Msg, TheDesignSection.SizeStandard, False, False, 1, -1, BinaryResources.GetDouble(3), False)
            End If
        End If
        ' The bottom run requires BottomValue, the RSbot index of the bottom cut, to be zero or
        ' more and the bottom moment to be below zero.
        If BottomValue >= 0 Then
            If PuMu2(0).MomentX < 0.0# Then
                Msg = "OptimizeLoc bottom" & Math.Round(TheSolution.RES.EL(BottomLocation), BinaryResources.GetInt(2))
                OpBottom = dsg.OptimizeConcreteSection(T2_SlabReinf_Original, False, SlabDesign.MaterialCodes(TheDesignSection.ConcCodeIndex), TheDesignSection.ConcCodeIndex, StressStrainError, TheDesignSection.ProjectInfo, 0.0#, False, FieldStress2, PuMu2, DeviationMinBar, DeviationMaxBar, TheProject.RebarSteel, TheProject.Concrete, Msg, TheDesignSection.SizeStandard, False, False, 1, -1, BinaryResources.GetDouble(3), False)
            End If
        End If
        ' After a top run, its RStop layer replaces reinforcement TopSlabReinfIndex. When the
        ' bottom run did not succeed, the top run's RSbot layer also replaces reinforcement
        ' TopValue.
        If OpTop Then
            _ReinforcementSet.SetReinforcementSetFromReinforcementLayer(TopSlabReinfIndex, T_SlabReinf_Original.RStop(0), T_SlabReinf_Original.FlangeWidth)
            TheDsg.Reinforcements(TopSlabReinfIndex) = _ReinforcementSet.Reinforcements(TopSlabReinfIndex).clone()
            If Not OpBottom Then
                _ReinforcementSet.SetReinforcementSetFromReinforcementLayer(TopValue, T_SlabReinf_Original.RSbot(0), T_SlabReinf_Original.FlangeWidth)
                TheDsg.Reinforcements(TopValue) = _ReinforcementSet.Reinforcements(TopValue).clone()
            End If
        End If
        ' A bottom run writes the RSbot layer of T_SlabReinf_Original to reinforcement
        ' BottomValue; whenever this runs, the TopValue write above is skipped.
        If OpBottom Then
            _ReinforcementSet.SetReinforcementSetFromReinforcementLayer(BottomValue, T_SlabReinf_Original.RSbot(0), T_SlabReinf_Original.FlangeWidth)
            TheDsg.Reinforcements(BottomValue) = _ReinforcementSet.Reinforcements(BottomValue).clone()
        End If
        Return _Updated
    End Function
    ''' <summary>
    ''' Re-designs the toe and heel slab reinforcement of the retaining wall behind child wall
    ''' ChildIndex. It gathers every calculated wall in MyWalls that uses the same retaining-wall
    ''' index and takes envelopes of that wall data's stored stage results over their active stages.
    ''' It then optimizes the toe section and the heel section against those envelopes and writes
    ''' the new layers into TheProject.WallDataItems. Returns True if either optimization reported
    ''' an update.
    ''' </summary>
    Public Function OptimizeRTheelToeReinforcement(ByRef MyWalls() As SummaryTableBuilder.DesignSection, ByRef ChildIndex As Integer, ByRef ParentIndex As Integer, ByRef TheProject As CountryLookup.ProjectModel)
        ' ParentIndex is first resolved to its design-section parent, and most later lookups of
        ' the child wall go through that index.
        Dim ParentOfChildIndex As Integer = MOD_DesignSection.GetMyDSparent(MyWalls, ParentIndex)
        Dim MyLinkedWalls As New List(Of PairItemModule.PairItemSelection)
        Dim RT_Index As Integer = MyWalls(ParentOfChildIndex).Walls(ChildIndex).MyWall.MyRT_WallIndex
        Dim myConccode As ConcreteCodeDefaults.ConcreteCode = SlabDesign.MaterialCodes(MyWalls(ParentOfChildIndex).ConcCodeIndex)
        Dim myDSG As WallData = TheProject.WallDataItems(RT_Index)
        Dim UseLoadFactor As Boolean
        Dim StressStrainError As Boolean
        Dim DeviationMinBar As Double, DeviationMaxBar As Double
        Dim ToeUpdated As Boolean
        Dim HeelUpdated As Boolean

        ' A design section is a candidate if it is the parent, links to the parent, or has any
        ' wall whose retaining-wall index equals RT_Index.
        For DSindex As Integer = 0 To MyWalls.GetUpperBound(0)
            Dim IsStemTag As Boolean = False
            If DSindex = ParentOfChildIndex Then
                IsStemTag = True
            ElseIf MyWalls(DSindex).LinkToDesignSection And MyWalls(DSindex).LinkIndex = ParentOfChildIndex Then
                IsStemTag = True
            Else
                For WLindex As Integer = 0 To MyWalls(DSindex).GetNumberOfWalls
                    If MyWalls(DSindex).Walls(WLindex).MyWall.UseRT_Wall Then
                        If MyWalls(DSindex).Walls(WLindex).MyWall.MyRT_WallIndex = RT_Index Then
                            IsStemTag = True
                            Exit For
                        End If
                    End If
                Next
            End If
            If IsStemTag Then
                ' Only calculated candidates contribute. Each of their walls that uses RT_Index is
                ' listed as a (section, wall) pair, so a candidate whose walls use other indices
                ' adds nothing.
                If MyWalls(DSindex).IsCalculated Then
                    For WLindex As Integer = 0 To MyWalls(DSindex).GetNumberOfWalls
                        If MyWalls(DSindex).Walls(WLindex).MyWall.UseRT_Wall Then
                            If MyWalls(DSindex).Walls(WLindex).MyWall.MyRT_WallIndex = RT_Index Then
                                MyLinkedWalls.Add(New PairItemModule.PairItemSelection With {.ItemId = DSindex, .StartValue = WLindex})
                            End If
                        End If
                    Next
                End If
            End If

        Next
        ' Envelope values start at zero and only grow through Math.Max, so they are never
        ' negative; if every stage value is negative, they stay zero.
        Dim RTmaxHeelSlabMx As Double = 0.0#
        Dim RTmaxToeSlabMx As Double = 0.0#
        Dim RTmaxHeelSlabP As Double = 0.0#
        Dim RTminHeelSlabMx As Double = 0.0#
        Dim RTminHeelSlabP As Double = 0.0#
        'find limits
        For Each LinkWall As PairItemModule.PairItemSelection In MyLinkedWalls
            Dim myDS As SummaryTableBuilder.DesignSection = MyWalls(LinkWall.ItemId)
            Dim MyWall As Integer = LinkWall.StartValue
            For STAGEindex As Integer = 0 To myDS.GetNumberOfStages
                If myDS.Walls(MyWall).Stages(STAGEindex).IsActive Then
                    ' Each stage value from the wall data is scaled by the section's field stress
                    ' factor for that stage, except Forces, which enters unscaled.
                    Dim fs As Double = myDS.ReturnWallFS_STR(STAGEindex)
                    RTminHeelSlabP = Math.Max(RTminHeelSlabP, TheProject.WallDataItems(myDS.Walls(MyWall).MyWall.MyRT_WallIndex).Deflections2(STAGEindex) * fs)
                    RTmaxToeSlabMx = Math.Max(RTmaxToeSlabMx, TheProject.WallDataItems(myDS.Walls(MyWall).MyWall.MyRT_WallIndex).ActiveForces(STAGEindex) * fs)
                    RTmaxHeelSlabMx = Math.Max(RTmaxHeelSlabMx, TheProject.WallDataItems(myDS.Walls(MyWall).MyWall.MyRT_WallIndex).ShearForces(STAGEindex) * fs)
                    RTmaxHeelSlabP = Math.Max(RTmaxHeelSlabP, TheProject.WallDataItems(myDS.Walls(MyWall).MyWall.MyRT_WallIndex).Forces(STAGEindex))
                End If
            Next
        Next
        ' These indices start at -1 and are handed to ReturnToeSlabSection; afterwards they are
        ' the reinforcement indices the toe layers are written to.
        Dim TopLocation As Integer = -1
        Dim BottomLocation As Integer = -1
        Dim WallStation As Integer = -1

        If MyWalls(ParentOfChildIndex).AnalysisSettings.WL_MinBar.Name IsNot Nothing Then
            MyWalls(ParentOfChildIndex).AnalysisSettings.WL_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), MyWalls(ParentOfChildIndex).AnalysisSettings.WL_MinBar.Name)
            DeviationMinBar = MyWalls(ParentOfChildIndex).AnalysisSettings.WL_MinBar.Diameter
        End If
        If MyWalls(ParentOfChildIndex).AnalysisSettings.WL_MaxBar.Name IsNot Nothing Then
            MyWalls(ParentOfChildIndex).AnalysisSettings.WL_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), MyWalls(ParentOfChildIndex).AnalysisSettings.WL_MaxBar.Name)
            DeviationMaxBar = MyWalls(ParentOfChildIndex).AnalysisSettings.WL_MaxBar.Diameter
        End If
        If DeviationMaxBar = 0.0# Then
            For Each bRebar As SlabDesign.Rebar In CountryLookup.Rebars()
                DeviationMaxBar = Math.Max(DeviationMaxBar, bRebar.Diameter)
            Next
        End If
        Dim dsg1 As New SectionModule.ConcreteSection(0)

        ' The toe is handled only when the wall data has one; ReturnToeSlabSection supplies the
        ' section and the UseLoadFactor flag read just below.
        If myDSG.UseToe Then
            dsg1 = TheProject.WallDataItems(MyWalls(ParentOfChildIndex).Walls(ChildIndex).MyWall.MyRT_WallIndex).ReturnToeSlabSection(MyWalls(ParentIndex).ProjectInfo,
                                                                               WallStation, TheProject,
                                                                               TopLocation, BottomLocation, UseLoadFactor)
            Dim PuMy(0) As BeamLoadFunctions.BeamLoad
            ' One load case: the negated envelope RTminHeelSlabP, multiplied by a resource factor
            ' when UseLoadFactor is set.
            PuMy(0).MomentX = (-RTminHeelSlabP)
            If UseLoadFactor Then PuMy(0).MomentX *= BinaryResources.GetDouble(3)
            Dim FieldStress() As Double = {BinaryResources.GetDouble(9)}
            Dim psgToe As New ShearDesign.ShearCalculator
            ToeUpdated = psgToe.OptimizeConcreteSection(dsg1, False, myConccode,
                                                                             MyWalls(ParentOfChildIndex).ConcCodeIndex,
                                                                            StressStrainError,
                                                                             TheProject.GeneralInfo, BinaryResources.GetDouble(9),
                                                                             False, FieldStress, PuMy,
                                                                             DeviationMinBar, DeviationMaxBar,
                                                                             TheProject.RebarSteel,
                                                                             TheProject.Concrete, "Opt.  Slab", MyWalls(ParentOfChildIndex).SizeStandard, False, False, 1, -1, BinaryResources.GetDouble(3), False)
            ' On success, the toe's RStop layer goes to TopLocation and its RSbot layer to
            ' BottomLocation, both in the child's wall data and in the RT_Index item.
            If ToeUpdated Then
                If dsg1 IsNot Nothing Then
                    TheProject.WallDataItems(MyWalls(ParentOfChildIndex).Walls(ChildIndex).MyWall.MyRT_WallIndex).SetReinforcementSetFromReinforcementLayer(TopLocation, dsg1.RStop(0), dsg1.FlangeWidth)
                    TheProject.WallDataItems(MyWalls(ParentOfChildIndex).Walls(ChildIndex).MyWall.MyRT_WallIndex).SetReinforcementSetFromReinforcementLayer(BottomLocation, dsg1.RSbot(0), dsg1.FlangeWidth)
                    TheProject.WallDataItems(RT_Index).SetReinforcementSetFromReinforcementLayer(TopLocation, dsg1.RStop(0), dsg1.FlangeWidth)
                    TheProject.WallDataItems(RT_Index).SetReinforcementSetFromReinforcementLayer(BottomLocation, dsg1.RSbot(0), dsg1.FlangeWidth)
                End If
            End If
        End If

        ' Heel face indices, handed to ReturnHeelSlabSection the same way.
        Dim TopToeLocation As Integer = -1, BottomToeLocation As Integer = -1
        If myDSG.UseHeel Then
            Dim dsg2 As SectionModule.ConcreteSection = TheProject.WallDataItems(MyWalls(ParentOfChildIndex).Walls(ChildIndex).MyWall.MyRT_WallIndex).ReturnHeelSlabSection(MyWalls(ParentIndex).ProjectInfo,
                                                                               WallStation, TheProject,
                                                                               TopToeLocation, BottomToeLocation, UseLoadFactor)
            ' Two load cases: the negated RTmaxHeelSlabP, factored when UseLoadFactor is set, and
            ' the negated RTminHeelSlabMx, which is never factored.
            Dim PuMy2(1) As BeamLoadFunctions.BeamLoad
            PuMy2(0).MomentX = (-RTmaxHeelSlabP)
            PuMy2(1).MomentX = (-RTminHeelSlabMx)
            If UseLoadFactor Then PuMy2(0).MomentX *= BinaryResources.GetDouble(3)
            Dim FieldStress2() As Double = {BinaryResources.GetDouble(9), BinaryResources.GetDouble(9)}
            Dim psgHeel As New ShearDesign.ShearCalculator
            HeelUpdated = psgHeel.OptimizeConcreteSection(dsg2, False, myConccode,
                                                                             MyWalls(ParentOfChildIndex).ConcCodeIndex,
                                                                            StressStrainError,
                                                                             TheProject.GeneralInfo, BinaryResources.GetDouble(9),
                                                                             False, FieldStress2, PuMy2,
                                                                             DeviationMinBar, DeviationMaxBar,
                                                                             TheProject.RebarSteel,
                                                                             TheProject.Concrete, "Opt.  Slab", MyWalls(ParentOfChildIndex).SizeStandard, False, False, 1, -1, BinaryResources.GetDouble(3), False)
            If HeelUpdated Then
                If dsg2 IsNot Nothing Then
                    ' The heel's RStop layer always goes to TopToeLocation.
                    TheProject.WallDataItems(RT_Index).SetReinforcementSetFromReinforcementLayer(TopToeLocation, dsg2.RStop(0), dsg2.FlangeWidth)
                    TheProject.WallDataItems(MyWalls(ParentOfChildIndex).Walls(ChildIndex).MyWall.MyRT_WallIndex).SetReinforcementSetFromReinforcementLayer(TopToeLocation, dsg2.RStop(0), dsg2.FlangeWidth)
                    ' When the toe was also updated and both slabs share one bottom reinforcement
                    ' index, the heel's RSbot layer replaces it only if its steel per strip, bar
                    ' area × bars, is larger. Example: toe 200 × 5 = 1000 and heel 150 × 8 = 1200,
                    ' so the heel layer is written. With different indices, or with no toe update,
                    ' the heel layer is written directly.
                    If ToeUpdated Then
                        If BottomToeLocation = BottomLocation Then
                            Dim AST_Toe As Double = dsg1.RSbot(0).Bar.SteelArea * dsg1.RSbot(0).Position2
                            Dim AST_heel As Double = dsg2.RSbot(0).Bar.SteelArea * dsg2.RSbot(0).Position2
                            If AST_heel > AST_Toe Then
                                TheProject.WallDataItems(RT_Index).SetReinforcementSetFromReinforcementLayer(BottomToeLocation, dsg2.RSbot(0), dsg2.FlangeWidth)
                                TheProject.WallDataItems(MyWalls(ParentOfChildIndex).Walls(ChildIndex).MyWall.MyRT_WallIndex).SetReinforcementSetFromReinforcementLayer(BottomToeLocation, dsg2.RSbot(0), dsg2.FlangeWidth)
                            End If
                        Else
                            TheProject.WallDataItems(RT_Index).SetReinforcementSetFromReinforcementLayer(BottomToeLocation, dsg2.RSbot(0), dsg2.FlangeWidth)
                            TheProject.WallDataItems(MyWalls(ParentOfChildIndex).Walls(ChildIndex).MyWall.MyRT_WallIndex).SetReinforcementSetFromReinforcementLayer(BottomToeLocation, dsg2.RSbot(0), dsg2.FlangeWidth)
                        End If
                    Else
                        TheProject.WallDataItems(RT_Index).SetReinforcementSetFromReinforcementLayer(BottomToeLocation, dsg2.RSbot(0), dsg2.FlangeWidth)
                        TheProject.WallDataItems(MyWalls(ParentOfChildIndex).Walls(ChildIndex).MyWall.MyRT_WallIndex).SetReinforcementSetFromReinforcementLayer(BottomToeLocation, dsg2.RSbot(0), dsg2.FlangeWidth)
                    End If
                End If

            End If
        End If
        If HeelUpdated Or ToeUpdated Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' True when Xave lies between the outline's x-limits at Elev, limits included, and False when
    ''' those limits cannot be found. Example: limits 2 and 6 give True for 2, 4 and 6, and False
    ''' for 6.1.
    ''' </summary>
    Public Function Detect_RT_Wall(ByRef MyPoints As WallData, ByVal Xave As Double, ByVal Elev As Double) As Boolean
        Dim MinX As Double = Nothing, MaxX As Double = Nothing
        Dim RT_Wall As Boolean = False
        If Find_RT_Xlimits_AtEL(MyPoints, Elev, MinX, MaxX) Then
            If (Xave < MinX) = False And (Xave > MaxX) = False Then
                RT_Wall = True
            End If
        End If
        Return RT_Wall
    End Function
    ''' <summary>
    ''' Classifies the point (Xave, Elev) against the wall outline as an integer code. It is -1 when
    ''' the point is outside the x-limits at Elev or those limits cannot be found. A positive result
    ''' from the re-entrant test is returned first. Otherwise the code depends on whether Elev is
    ''' the lower or upper boundary at Xave, and on outline corners, x-limits or horizontal edges.
    ''' It is 0 when none of these match.
    ''' </summary>
    Public Function Detect_RT_Wall_POS(ByRef MyPoints As WallData, ByVal Xave As Double, ByVal Elev As Double) As Integer
        Dim RT_WallPos As Integer = -1
        Dim MinX_Idx1 As Double = Nothing, MaxX_Idx1 As Double = Nothing
        ' Bounding box of all nodes, seeded from node 0 so the loop can start at 1.
        Dim MinY_Idx1 As Double = MyPoints.NodeY(0)
        Dim MaxY_Idx1 As Double = MyPoints.NodeY(0)
        Dim CurY As Double, CurX As Double
        Dim MinXpnt As Double = MyPoints.NodeX(0)
        Dim MaxXpnt As Double = MyPoints.NodeX(0)
        For k = 1 To MyPoints.NodeX.GetUpperBound(0)
            CurY = MyPoints.NodeY(k)
            MinY_Idx1 = Math.Min(MinY_Idx1, CurY)
            MaxY_Idx1 = Math.Max(MaxY_Idx1, CurY)
            CurX = MyPoints.NodeX(k)
            MinXpnt = Math.Min(MinXpnt, CurX)
            MaxXpnt = Math.Max(MaxXpnt, CurX)
        Next
        If Find_RT_Xlimits_AtEL(MyPoints, Elev, MinX_Idx1, MaxX_Idx1) Then
            If (Xave < MinX_Idx1) = False And (Xave > MaxX_Idx1) = False Then
                Try
                    ' Any exception from the re-entrant test is ignored, and the edge tests below
                    ' run instead; a result of 0 or less also falls through.
                    Dim RT_Wall_Node As Integer = GeometryHelpers.Inter_ClosePath_ReEntrant(MyPoints.NodeX, MyPoints.NodeY, Xave, Elev)
                    If RT_Wall_Node > 0 Then
                        RT_WallPos = RT_Wall_Node
                        Return RT_WallPos
                    End If
                Catch ex As Exception

                End Try
                Dim YminXave As Double
                Dim YmaxXave As Double
                ' Without a vertical span at Xave, the code stays -1.
                If Find_RT_Ylimits_AtX(MyPoints, Xave, YminXave, YmaxXave) Then
                    RT_WallPos = 0
                    ' A point on the lower boundary at Xave starts as 1 and is refined by the
                    ' corner tests below, most of which return at once.
                    If Elev = YminXave Then
                        RT_WallPos = 1
                        'Teorico llega solo para los extremos

                        If Elev = MaxY_Idx1 And Xave = MaxX_Idx1 Then
                            ' The lower boundary at Xave coincides with the outline's highest
                            ' elevation at its right limit.
                            RT_WallPos = 2
                            Return RT_WallPos
                        End If
                        ' At the bounding box's right edge, the matching node is searched from the
                        ' last node back to node 1. A horizontal edge arriving from node k - 1
                        ' gives 2, and any other edge a resource code. No matching node also gives
                        ' 2.
                        If Elev = YminXave And Xave = MaxXpnt Then
                            For k = MyPoints.NodeX.GetUpperBound(0) To 1 Step -1
                                If Xave = MyPoints.NodeX(k) And Elev = MyPoints.NodeY(k) Then
                                    'check if this point was a counter past levation then
                                    If MyPoints.NodeY(k) = MyPoints.NodeY(k - 1) Then
                                        RT_WallPos = 2
                                    Else
                                        RT_WallPos = BinaryResources.GetInt(2)
                                    End If
                                    Return RT_WallPos
                                End If
                            Next
                            RT_WallPos = 2
                            Return RT_WallPos
                        End If
                        ' At the bounding box's left edge only node 1 is checked. If node 1 is the
                        ' point, a node 2 at the same elevation selects one resource code and a
                        ' sloped edge another. Any other point gets the first code.
                        If Elev = YminXave And Xave = MinXpnt Then
                            If Xave = MyPoints.NodeX(1) And Elev = MyPoints.NodeY(1) Then
                                If MyPoints.NodeY(2) = MyPoints.NodeY(1) Then
                                    RT_WallPos = BinaryResources.GetInt(19)
                                Else
                                    RT_WallPos = BinaryResources.GetInt(18)
                                End If
                            Else
                                RT_WallPos = BinaryResources.GetInt(19)
                            End If
                            Return RT_WallPos
                        End If
                        If Elev = MaxY_Idx1 And Xave = MinX_Idx1 Then
                            'Left Point
                            RT_WallPos = BinaryResources.GetInt(19)
                            Return RT_WallPos
                        End If
                        ' Select Case takes the first matching case, so when both limits are equal
                        ' the left one wins. A left-limit match does not return and can be
                        ' overwritten by the upper-boundary test.
                        Select Case Xave
                            Case MinX_Idx1
                                RT_WallPos = BinaryResources.GetInt(18)
                            Case MaxX_Idx1
                                RT_WallPos = BinaryResources.GetInt(2)
                                Return RT_WallPos
                        End Select
                    End If
                    ' On the upper boundary at Xave, corners are told apart only by which x-limit
                    ' Xave equals; an Elev equal to the outline's lowest elevation gives the same
                    ' codes as any other height.
                    If Elev = YmaxXave Then
                        RT_WallPos = BinaryResources.GetInt(16)
                        If Xave = MaxX_Idx1 And Elev = MinY_Idx1 Then
                            RT_WallPos = BinaryResources.GetInt(15)
                        ElseIf Xave = MinX_Idx1 And Elev = MinY_Idx1 Then
                            RT_WallPos = BinaryResources.GetInt(17)
                        ElseIf Xave = MinX_Idx1 Then
                            RT_WallPos = BinaryResources.GetInt(17)
                        ElseIf Xave = MaxX_Idx1 Then
                            RT_WallPos = BinaryResources.GetInt(15)
                        End If
                    ElseIf Xave = MinX_Idx1 Then
                        RT_WallPos = BinaryResources.GetInt(18)
                    ElseIf Xave = MaxX_Idx1 Then
                        RT_WallPos = BinaryResources.GetInt(2)
                    Else
                        ' Otherwise, horizontal edges at Elev are scanned in order. Xave strictly
                        ' inside an edge running toward larger x returns 1. Xave at an edge's end
                        ' and equal to NodeX(0) + ExtentHeightMin returns a resource code. Xave
                        ' strictly inside an edge running toward smaller x sets a resource code
                        ' but scanning continues, so a later edge can still return.
                        For k = 0 To MyPoints.NodeX.GetUpperBound(0) - 1
                            If MyPoints.NodeY(k) = MyPoints.NodeY(k + 1) AndAlso Elev = MyPoints.NodeY(k) Then
                                If MyPoints.NodeX(k) < Xave And Xave < MyPoints.NodeX(k + 1) Then
                                    RT_WallPos = 1
                                    Return RT_WallPos
                                ElseIf Xave = MyPoints.NodeX(k + 1) And Xave = MyPoints.NodeX(0) + MyPoints.ExtentHeightMin Then
                                    RT_WallPos = BinaryResources.GetInt(23)
                                    Return RT_WallPos
                                ElseIf MyPoints.NodeX(k) > Xave And Xave > MyPoints.NodeX(k + 1) Then
                                    RT_WallPos = BinaryResources.GetInt(16)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If
        Return RT_WallPos
    End Function

    ''' <summary>
    ''' Thin wrapper over GeometryHelpers.Inter_ClosedPath_Y on the outline nodes; Detect_RT_Wall
    ''' and Detect_RT_Wall_POS use MinX and MaxX only when it returns True.
    ''' </summary>
    Public Function Find_RT_Xlimits_AtEL(ByRef MyPoints As WallData, ByRef Elev As Double, ByRef MinX As Double, ByRef MaxX As Double) As Boolean
        Return GeometryHelpers.Inter_ClosedPath_Y(MyPoints.NodeX, MyPoints.NodeY, MinX, MaxX, Elev)
    End Function

    ''' <summary>
    ''' Vertical counterpart: MinY and MaxY of the outline at Xave, from
    ''' GeometryHelpers.Inter_ClosedPath_X.
    ''' </summary>
    Public Function Find_RT_Ylimits_AtX(ByRef MyPoints As WallData, ByRef Xave As Double, ByRef MinY As Double, ByRef MaxY As Double) As Boolean
        Return GeometryHelpers.Inter_ClosedPath_X(MyPoints.NodeX, MyPoints.NodeY, MinY, MaxY, Xave)
    End Function

End Module
