Imports System.Math

Partial Module WallDesign

    ''' <summary>
    ''' Copies analysis state from source into target in a fixed order. Spacing, the two S values,
    ''' the soil profile and RES.x are copied first, on every call. Geometry, results, pressures and
    ''' springs each follow only when their flag is set. Last come the water-load and
    ''' bottom-reaction arrays. Each section reads the stage count from source.RES.bb again, so the
    ''' sections do not depend on each other for that bound.
    ''' </summary>
    Public Sub CopyWall(ByRef source As WallAnalysis.WallSolver, ByRef target As WallAnalysis.WallSolver, ByRef number1 As Integer, ByRef flag1 As Boolean, ByRef copyResults As Boolean, ByRef copyGeometry As Boolean, ByRef copyPressures As Boolean, ByRef copySprings As Boolean, ByRef section As SummaryTableBuilder.DesignSection, ByRef flag2 As Boolean, ByRef number2 As Integer, ByRef flag3 As Boolean, ByRef flag4 As Boolean, ByRef flag5 As Boolean, ByRef number3 As Integer, ByRef flag6 As Boolean, Optional flag7 As Boolean = False, Optional flag8 As Boolean = False)
        ' The loops treat both NodeCount() and GetUpperBound(0) as last indices rather than
        ' lengths, so every For runs from 0 to that value inclusive.
        Dim node, stage, nodeCount, NumberOfStages, index, lastIndex As Integer

        target.RES.x = source.RES.x
        target.Spacing = source.Spacing
        target.Spass = source.Spass
        target.Sact = source.Sact
        target.SoilProfile = source.SoilProfile

        ' Top, y, L and SpanIndex move only with copyGeometry, while x has already been copied
        ' above on every call.
        If copyGeometry = True Then
            target.RES.Top = source.RES.Top
            target.RES.x = source.RES.x
            target.RES.y = source.RES.y
            target.RES.L = source.RES.L
            target.SpanIndex = source.SpanIndex
        End If

        ' The results block is the only one that resizes the target's result arrays before writing
        ' into them.
        If copyResults = True Then
            Try
                ' RedimWallResults runs before any loop so the target arrays match the source
                ' bounds. For example, NodeCount 10 and a bb upper bound of 3 give 11 nodes by 4
                ' stages, so each two-dimensional array copies 44 values.
                nodeCount = source.NodeCount()
                NumberOfStages = source.RES.bb.GetUpperBound(0)
                target.Swater = source.Swater
                target.RedimWallResults(NumberOfStages, nodeCount)
                ' EL is indexed per node only and has no stage dimension.
                For node = 0 To nodeCount
                    target.RES.EL(node) = source.RES.EL(node)
                Next
                ' bb and bc are indexed per stage only, and bb's upper bound is what defines the
                ' stage range for every section of this method.
                For stage = 0 To NumberOfStages
                    target.RES.bb(stage) = source.RES.bb(stage)
                    target.RES.bc(stage) = source.RES.bc(stage)
                Next
                ' Per-node arrays and per-node-per-stage arrays are copied in the same pass,
                ' mixing RES members with solver-level arrays such as DisplacementDx and the nodal
                ' stresses.
                For node = 0 To nodeCount
                    target.RES.af(node) = source.RES.af(node)
                    target.RES.ag(node) = source.RES.ag(node)
                    target.RES.h(node) = source.RES.h(node)
                    For stage = 0 To NumberOfStages
                        target.RES.Excluded(node, stage) = source.RES.Excluded(node, stage)
                        target.RES.Pressure(node, stage) = source.RES.Pressure(node, stage)
                        target.RES.Moment(node, stage) = source.RES.Moment(node, stage)
                        target.RES.ShearI(node, stage) = source.RES.ShearI(node, stage)
                        target.RES.ShearJ(node, stage) = source.RES.ShearJ(node, stage)
                        target.DisplacementDx(node, stage) = source.DisplacementDx(node, stage)
                        target.SoilStressAq(node, stage) = source.SoilStressAq(node, stage)
                        target.SoilStressAn(node, stage) = source.SoilStressAn(node, stage)
                        target.FlexuralStiffness(node, stage) = source.FlexuralStiffness(node, stage)
                        target.NodalStressG(node, stage) = source.NodalStressG(node, stage)
                        target.NodalStressH(node, stage) = source.NodalStressH(node, stage)
                        target.NodalStressE(node, stage) = source.NodalStressE(node, stage)
                        target.NodalStressF(node, stage) = source.NodalStressF(node, stage)
                        target.RES.CapacityPositive(node, stage) = source.RES.CapacityPositive(node, stage)
                        target.RES.CapacityNegative(node, stage) = source.RES.CapacityNegative(node, stage)
                        target.RES.ReserveRatioPositive(node, stage) = source.RES.ReserveRatioPositive(node, stage)
                        target.RES.ReserveRatioNegative(node, stage) = source.RES.ReserveRatioNegative(node, stage)
                        target.SoilStressAp(node, stage) = source.SoilStressAp(node, stage)
                    Next
                Next
                ' These four RES members are assigned whole after the loops, with no indexing.
                target.RES.ar = source.RES.ar
                target.RES.[as] = source.RES.[as]
                target.RES.at = source.RES.at
                target.RES.au = source.RES.au
            Catch ex As Exception
                ' The message box reports the failure and execution carries on into the later
                ' blocks, so target may hold a partly copied result set.
                MsgBox(ex.ToString, , "Inconceivable phenomenon in function: WallsSub_CopyWall")
            End Try
        End If

        ' Unlike the results block, nothing here resizes the target. The target's pressure arrays
        ' must already span the source's node and stage range. Otherwise the index error lands in
        ' the Catch and every value after it stays uncopied.
        If copyPressures = True Then
            NumberOfStages = source.RES.bb.GetUpperBound(0)
            Try
                For node = 0 To source.NodeCount()
                    ' PressureAu and PressureAv are per-node only; all the arrays in the inner
                    ' loop are per node and stage.
                    target.PressureAu(node) = source.PressureAu(node)
                    target.PressureAv(node) = source.PressureAv(node)
                    For stage = 0 To NumberOfStages
                        target.PoreWaterI(node, stage) = source.PoreWaterI(node, stage)
                        target.PoreWaterJ(node, stage) = source.PoreWaterJ(node, stage)
                        target.EarthquakeM(node, stage) = source.EarthquakeM(node, stage)
                        target.EarthquakeN(node, stage) = source.EarthquakeN(node, stage)
                        target.SurchargeK(node, stage) = source.SurchargeK(node, stage)
                        target.SurchargeL(node, stage) = source.SurchargeL(node, stage)
                        target.WaterPressureO(node, stage) = source.WaterPressureO(node, stage)
                        target.WaterPressureP(node, stage) = source.WaterPressureP(node, stage)
                        target.PassivePressureQ(node, stage) = source.PassivePressureQ(node, stage)
                        target.PassivePressureR(node, stage) = source.PassivePressureR(node, stage)
                        target.AtRestT(node, stage) = source.AtRestT(node, stage)
                        target.AtRestU(node, stage) = source.AtRestU(node, stage)
                        target.AtRestV(node, stage) = source.AtRestV(node, stage)
                        target.ResultsRa(node, stage) = source.ResultsRa(node, stage)
                        target.AtRestS(node, stage) = source.AtRestS(node, stage)
                        target.EarthquakeAc(node, stage) = source.EarthquakeAc(node, stage)
                        target.EarthquakeAd(node, stage) = source.EarthquakeAd(node, stage)
                    Next
                Next
            Catch ex As Exception
                MsgBox(ex.ToString, , "Inconceivable phenomenon in function: WallsSub_CopyWall")
            End Try
        End If

        ' This block has no Try, so any failure here propagates to the caller and skips the
        ' water-load copy below.
        If copySprings Then
            ' ReDim Preserve keeps the target's existing spring entries that fit the new bound and
            ' drops any beyond it. For example, a target with 15 nodes and a source NodeCount of
            ' 10 keeps entries 0 to 10.
            ReDim Preserve target.ActiveSpringsA(0 To source.NodeCount())
            ReDim Preserve target.ActiveSpringsB(0 To source.NodeCount())
            ReDim Preserve target.PassiveSpringsA(0 To source.NodeCount())
            ReDim Preserve target.PassiveSpringsB(0 To source.NodeCount())
            NumberOfStages = source.RES.bb.GetUpperBound(0)
            For node = 0 To source.NodeCount()
                ' Each spring is passed with NumberOfStages before the stage loop writes R and
                ' Flow up to that bound.
                SoilSpringSetup.Redim_SoilSpringStages(target.ActiveSpringsA(node), NumberOfStages)
                SoilSpringSetup.Redim_SoilSpringStages(target.ActiveSpringsB(node), NumberOfStages)
                SoilSpringSetup.Redim_SoilSpringStages(target.PassiveSpringsA(node), NumberOfStages)
                SoilSpringSetup.Redim_SoilSpringStages(target.PassiveSpringsB(node), NumberOfStages)
                ' Only R and Flow are copied per stage here, whereas CopyStage_Wall moves the full
                ' per-stage spring state within one wall.
                For stage = 0 To NumberOfStages
                    target.ActiveSpringsA(node).R(stage) = source.ActiveSpringsA(node).R(stage)
                    target.ActiveSpringsB(node).R(stage) = source.ActiveSpringsB(node).R(stage)
                    target.PassiveSpringsA(node).R(stage) = source.PassiveSpringsA(node).R(stage)
                    target.PassiveSpringsB(node).R(stage) = source.PassiveSpringsB(node).R(stage)

                    target.ActiveSpringsA(node).Flow(stage) = source.ActiveSpringsA(node).Flow(stage)
                    target.ActiveSpringsB(node).Flow(stage) = source.ActiveSpringsB(node).Flow(stage)
                    target.PassiveSpringsA(node).Flow(stage) = source.PassiveSpringsA(node).Flow(stage)
                    target.PassiveSpringsB(node).Flow(stage) = source.PassiveSpringsB(node).Flow(stage)
                Next
            Next
        End If

        ' An empty Catch wraps this last block, so a failure here ends the method without any
        ' message.
        Try
            ' When the source has no water load, the method returns early, and BottomReaction and
            ' StageCount keep whatever the target already held.
            If source.WaterLoadAw Is Nothing Then Exit Sub
            lastIndex = source.WaterLoadAw.GetUpperBound(0)
            NumberOfStages = source.RES.bb.GetUpperBound(0)
            ' ReDim without Preserve discards the target's old contents, so the target ends with
            ' exactly the source's length.
            ReDim target.WaterLoadAw(0 To lastIndex)
            For index = 0 To lastIndex
                target.WaterLoadAw(index) = source.WaterLoadAw(index)
            Next
            ' If BottomReaction is Nothing, GetUpperBound throws and the empty Catch swallows it.
            ' WaterLoadAw is then already copied, but BottomReaction and StageCount are not.
            lastIndex = source.BottomReaction.GetUpperBound(0)
            ReDim target.BottomReaction(0 To lastIndex)
            For index = 0 To lastIndex
                target.BottomReaction(index) = source.BottomReaction(index)
            Next
            target.StageCount = source.StageCount
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies a wall section's design inputs from source to target. If target is Nothing a new Wall
    ''' is created, and because target is ByRef the caller's variable then holds it. The source is
    ''' also modified: a missing Tag, Lag_Settings, MyBoxSheet, SecondaryPile or UserBeams is filled
    ''' in on it before copying. ID, tag and name move only when their flags are set.
    ''' </summary>
    Public Sub CopyWallSection(ByRef source As Wall, ByRef target As Wall, ByRef Name_Assign As Boolean, Optional ID_Assign As Boolean = False, Optional Tag_Assign As Boolean = False)
        Dim i As Integer
        If target Is Nothing Then
            target = New Wall
        End If

        If ID_Assign Then target.ID = source.ID
        If Tag_Assign Then
            ' An empty source tag is replaced on the source itself with a decoded default before
            ' being copied, so both walls end with the same tag.
            If source.Tag = "" Then source.Tag = TextDecoder.Decode("", 398498)
            target.Tag = source.Tag
        End If
        ' This runs even when Tag_Assign is False, filling an empty target tag with a decoded
        ' default.
        If target.Tag = "" Then target.Tag = TextDecoder.Decode("", 398584)

        ' The source must hold settings so that CopyTo has an object to call on, which is why a
        ' fresh one is created on the source when it is missing.
        If source.Lag_Settings Is Nothing Then source.Lag_Settings = New LaggingDesign.LaggingSettings
        source.Lag_Settings.CopyTo(target.Lag_Settings)
        If Name_Assign Then target.Name = source.Name
        ' From here to SoldierPileIsDrilled, each property is a direct assignment with no checks.
        target.WallType = source.WallType
        target.PileType = source.PileType
        target.WallTypeClassIndex = source.WallTypeClassIndex
        target.PipeIsCustom = source.PipeIsCustom
        target.PipesIncludeConcreteCap = source.PipesIncludeConcreteCap
        target.PlainConcreteCodeMode = source.PlainConcreteCodeMode
        target.Lb = source.Lb
        target.Width = source.Width
        target.S = source.S
        target.Swater = source.Swater
        target.Fc = source.Fc
        target.Econc = source.Econc
        target.FyRebar = source.FyRebar
        target.Esteel = source.Esteel
        target.FySteel = source.FySteel
        target.vP = source.vP
        target.Spass = source.Spass
        target.Sact = source.Sact
        target.PileOffset = source.PileOffset
        target.PileOffsetRigidBehavior = source.PileOffsetRigidBehavior
        target.PileOffsetStiffnessFactor = source.PileOffsetStiffnessFactor
        target.UsePileOffset = source.UsePileOffset
        target.gSteel = source.gSteel
        target.gConc = source.gConc
        target.UseReinforcement = source.UseReinforcement
        target.UsePlainConcrete = source.UsePlainConcrete
        target.FcTP = source.FcTP
        target.FillWConcrete = source.FillWConcrete
        target.UseCover = source.UseCover
        target.UsePipeThread = source.UsePipeThread
        target.ThreadReduce = source.ThreadReduce
        target.ConcreteEffectI = source.ConcreteEffectI
        target.LxUnbraced_Subgrade = source.LxUnbraced_Subgrade
        target.ConcMatIndex = source.ConcMatIndex
        target.ConcSteelIndex = source.ConcSteelIndex
        target.SteelMatIndex = source.SteelMatIndex
        target.UnreinforcedConcMatIndex = source.UnreinforcedConcMatIndex
        target.TimberMatIndex = source.TimberMatIndex
        target.UseGFRP = source.UseGFRP
        target.GFRPmatIndex = source.GFRPmatIndex
        target.Sheet = source.Sheet
        target.Beam = source.Beam
        target.CombinedSheet = source.CombinedSheet
        target.CombinedSheetData = source.CombinedSheetData
        ' Copy is given the target instance, so both sides are made to hold a SheetPile before the
        ' call.
        If source.MyBoxSheet Is Nothing Then source.MyBoxSheet = New SheetPileModule.SheetPile
        If target.MyBoxSheet Is Nothing Then target.MyBoxSheet = New SheetPileModule.SheetPile
        source.MyBoxSheet.Copy(target.MyBoxSheet)
        target.UseDoubleChannel = source.UseDoubleChannel
        target.ChannelOffset = source.ChannelOffset
        target.SP_ClaysIgnore = source.SP_ClaysIgnore
        target.SP_ClaysM = source.SP_ClaysM
        target.Secant_EmptyPile_Different = source.Secant_EmptyPile_Different
        target.Secant_EmptyPile_Size = source.Secant_EmptyPile_Size
        target.Secant_MultipleEmptyPiles = source.Secant_MultipleEmptyPiles
        target.Secant_NemptyPiles = source.Secant_NemptyPiles
        ' A negative count is clamped to zero. For example, -2 becomes 0, while 3 stays 3.
        target.Secant_NemptyPiles = Max(target.Secant_NemptyPiles, 0)
        target.UseMultipleSlabs = source.UseMultipleSlabs
        target.SoldierPileIsDrilled = source.SoldierPileIsDrilled

        ' Diaphragm and Offsets on the target are rebuilt to the source's Diaphragm bound,
        ' discarding their previous contents.
        Dim lastIndex As Integer = source.Diaphragm.GetUpperBound(0)
        ReDim target.Diaphragm(0 To lastIndex)
        ReDim target.Offsets(0 To lastIndex)
        ' The loop starts at 1, so slot 0 of the rebuilt Diaphragm and Offsets arrays is left at
        ' its default by the loop itself.
        For i = 1 To lastIndex

            ' A blank section is put in each slot first so that Copy has a target instance to
            ' write into.
            target.Diaphragm(i) = New SectionModule.ConcreteSection(0)
            Try
                ' If source.Offsets is shorter than Diaphragm or missing, the lookup throws and
                ' the slot falls back to 0.18.
                target.Offsets(i) = source.Offsets(i)
            Catch
                target.Offsets(i) = 0.18
            End Try
            Try
                source.Diaphragm(i).Copy(target.Diaphragm(i))
            Catch
                ' When copying slot i fails, source.Diaphragm is cut to its first slot and that
                ' slot is copied into target slot 0, while target slot i keeps its blank section.
                ' After the cut, every later i also lands here and repeats the slot-0 copy.
                ReDim Preserve source.Diaphragm(0)
                source.Diaphragm(0).Copy(target.Diaphragm(0))
            End Try
        Next
        ' A missing UserBeams array becomes a one-slot array on the source. lastIndex 0 then keeps
        ' the copy loop from running, and the target gets a single default slot.
        If source.UserBeams Is Nothing Then
            lastIndex = 0
            ReDim source.UserBeams(0)
        Else
            lastIndex = source.UserBeams.GetUpperBound(0)
        End If
        ReDim target.UserBeams(0 To lastIndex)
        ' As with Diaphragm, slot 0 of the target's UserBeams is not assigned by this loop.
        For i = 1 To lastIndex
            target.UserBeams(i) = source.UserBeams(i)
        Next
        target.LagIndex_Conc = source.LagIndex_Conc
        target.LagIndex_Timber = source.LagIndex_Timber
        target.LagPosition = source.LagPosition
        target.LagType = source.LagType
        target.Lag_SteelFy = source.Lag_SteelFy
        target.Lag_SteelT = source.Lag_SteelT
        target.HasReinforcedSecondaryPile = source.HasReinforcedSecondaryPile
        ' The source gets a SecondaryPile if it has none, and the target always gets a new blank
        ' section, so Copy writes into an instance created here rather than one the target already
        ' held.
        If source.SecondaryPile Is Nothing Then source.SecondaryPile = New SectionModule.ConcreteSection(0)
        target.SecondaryPile = New SectionModule.ConcreteSection(0)
        source.SecondaryPile.Copy(target.SecondaryPile)
        target.SheetPile = source.SheetPile.Clone
        target.CorrugatedSheet = source.CorrugatedSheet.Clone
        target.Permeability = source.Permeability
        target.FEM3DMODE = source.FEM3DMODE
        target.USERPLATE = source.USERPLATE.Clone
        target.IncludeReinforcementEI = source.IncludeReinforcementEI
        target.FEM3D_RATIOA13 = source.FEM3D_RATIOA13
        target.FEM3D_RATIOA23 = source.FEM3D_RATIOA23
        target.FEM3D_RATIOI2 = source.FEM3D_RATIOI2
        target.FEM3D_RATIOI12 = source.FEM3D_RATIOI12
        target.HasFillerPile = source.HasFillerPile
    End Sub

    ''' <summary>
    ''' Copies one stage's data onto another stage within the same wall. This covers the stage
    ''' bounds, the per-node pressures and results, and the full per-stage state of the four spring
    ''' sets. Each group sits in its own Try with an empty Catch, so an out-of-range stage or a
    ''' missing array silently skips the rest of that group for that node while later groups still
    ''' run.
    ''' </summary>
    Public Sub CopyStage_Wall(ByRef wall As WallAnalysis.WallSolver, sourceIndex As Integer, targetIndex As Integer)
        Dim i, TargetStage, SourceStage, nodeCount As Integer
        ' nodeCount is used as an inclusive last index, as in CopyWall.
        nodeCount = wall.NodeCount()
        TargetStage = targetIndex
        SourceStage = sourceIndex
        Try
            ' The target stage's bb and bc entries are overwritten. When sourceIndex equals
            ' targetIndex, every assignment here rewrites a value with itself.
            wall.RES.bb(TargetStage) = wall.RES.bb(SourceStage)
            wall.RES.bc(TargetStage) = wall.RES.bc(SourceStage)
        Catch ex As Exception

        End Try

        For i = 0 To nodeCount
            Try
                ' Stiffness has its own Try, so it is still copied when the pressure arrays below
                ' fail for this node.
                wall.FlexuralStiffness(i, TargetStage) = wall.FlexuralStiffness(i, SourceStage)
            Catch ex As Exception

            End Try
            Try
                ' A failure at any line leaves the earlier lines of this group copied for node i
                ' and the later ones not. AtRestS, the earthquake arrays, SoilStressAp, the nodal
                ' stresses and Excluded are not part of this list, so their target-stage values
                ' stay as they were.
                wall.PoreWaterI(i, TargetStage) = wall.PoreWaterI(i, SourceStage)
                wall.PoreWaterJ(i, TargetStage) = wall.PoreWaterJ(i, SourceStage)
                wall.WaterPressureO(i, TargetStage) = wall.WaterPressureO(i, SourceStage)
                wall.WaterPressureP(i, TargetStage) = wall.WaterPressureP(i, SourceStage)
                wall.SurchargeK(i, TargetStage) = wall.SurchargeK(i, SourceStage)
                wall.SurchargeL(i, TargetStage) = wall.SurchargeL(i, SourceStage)
                wall.AtRestV(i, TargetStage) = wall.AtRestV(i, SourceStage)
                wall.ResultsRa(i, TargetStage) = wall.ResultsRa(i, SourceStage)
                wall.AtRestT(i, TargetStage) = wall.AtRestT(i, SourceStage)
                wall.AtRestU(i, TargetStage) = wall.AtRestU(i, SourceStage)
                wall.PassivePressureQ(i, TargetStage) = wall.PassivePressureQ(i, SourceStage)
                wall.PassivePressureR(i, TargetStage) = wall.PassivePressureR(i, SourceStage)
                wall.RES.CapacityPositive(i, TargetStage) = wall.RES.CapacityPositive(i, SourceStage)
                wall.RES.CapacityNegative(i, TargetStage) = wall.RES.CapacityNegative(i, SourceStage)
                wall.RES.ReserveRatioPositive(i, TargetStage) = wall.RES.ReserveRatioPositive(i, SourceStage)
                wall.RES.ReserveRatioNegative(i, TargetStage) = wall.RES.ReserveRatioNegative(i, SourceStage)
            Catch ex As Exception
            End Try
            Try
                ' Solver results and displacement form a third group, independent of the pressure
                ' group above.
                wall.RES.Pressure(i, TargetStage) = wall.RES.Pressure(i, SourceStage)
                wall.RES.ShearI(i, TargetStage) = wall.RES.ShearI(i, SourceStage)
                wall.RES.ShearJ(i, TargetStage) = wall.RES.ShearJ(i, SourceStage)
                wall.RES.Moment(i, TargetStage) = wall.RES.Moment(i, SourceStage)
                wall.DisplacementDx(i, TargetStage) = wall.DisplacementDx(i, SourceStage)
                wall.SoilStressAq(i, TargetStage) = wall.SoilStressAq(i, SourceStage)
                wall.SoilStressAn(i, TargetStage) = wall.SoilStressAn(i, SourceStage)
            Catch ex As Exception

            End Try
        Next

        ' The spring loop runs after all the pressure and result copies over the same node range.
        For i = 0 To nodeCount
            Try
                ' All four spring sets share one Try, so a failure in ActiveSpringsA(i) also skips
                ' ActiveSpringsB and both passive sets for node i. The other nodes are still
                ' processed.
                wall.ActiveSpringsA(i).BulkDensity(TargetStage) = wall.ActiveSpringsA(i).BulkDensity(SourceStage)
                wall.ActiveSpringsA(i).Moisture(TargetStage) = wall.ActiveSpringsA(i).Moisture(SourceStage)
                wall.ActiveSpringsA(i).BackPressure(TargetStage) = wall.ActiveSpringsA(i).BackPressure(SourceStage)
                wall.ActiveSpringsA(i).IsActive(TargetStage) = wall.ActiveSpringsA(i).IsActive(SourceStage)
                wall.ActiveSpringsA(i).IsFixed(TargetStage) = wall.ActiveSpringsA(i).IsFixed(SourceStage)
                wall.ActiveSpringsA(i).R(TargetStage) = wall.ActiveSpringsA(i).R(SourceStage)
                wall.ActiveSpringsA(i).Rmin(TargetStage) = wall.ActiveSpringsA(i).Rmin(SourceStage)
                wall.ActiveSpringsA(i).Weight(TargetStage) = wall.ActiveSpringsA(i).Weight(SourceStage)
                wall.ActiveSpringsA(i).Rmax(TargetStage) = wall.ActiveSpringsA(i).Rmax(SourceStage)
                wall.ActiveSpringsA(i).Porosity(TargetStage) = wall.ActiveSpringsA(i).Porosity(SourceStage)
                wall.ActiveSpringsA(i).Pressure(TargetStage) = wall.ActiveSpringsA(i).Pressure(SourceStage)
                wall.ActiveSpringsA(i).Flow(TargetStage) = wall.ActiveSpringsA(i).Flow(SourceStage)
                wall.ActiveSpringsA(i).Sv(TargetStage) = wall.ActiveSpringsA(i).Sv(SourceStage)
                wall.ActiveSpringsA(i).XValues(TargetStage) = wall.ActiveSpringsA(i).XValues(SourceStage)
                wall.ActiveSpringsA(i).YValues(TargetStage) = wall.ActiveSpringsA(i).YValues(SourceStage)
                wall.ActiveSpringsA(i).xMin(TargetStage) = wall.ActiveSpringsA(i).xMin(SourceStage)
                wall.ActiveSpringsA(i).xMax(TargetStage) = wall.ActiveSpringsA(i).xMax(SourceStage)
                wall.ActiveSpringsA(i).OCR(TargetStage) = wall.ActiveSpringsA(i).OCR(SourceStage)

                ' The same eighteen per-stage fields are copied for each spring set, in the same
                ' order.
                wall.ActiveSpringsB(i).BulkDensity(TargetStage) = wall.ActiveSpringsB(i).BulkDensity(SourceStage)
                wall.ActiveSpringsB(i).Moisture(TargetStage) = wall.ActiveSpringsB(i).Moisture(SourceStage)
                wall.ActiveSpringsB(i).BackPressure(TargetStage) = wall.ActiveSpringsB(i).BackPressure(SourceStage)
                wall.ActiveSpringsB(i).IsActive(TargetStage) = wall.ActiveSpringsB(i).IsActive(SourceStage)
                wall.ActiveSpringsB(i).IsFixed(TargetStage) = wall.ActiveSpringsB(i).IsFixed(SourceStage)
                wall.ActiveSpringsB(i).R(TargetStage) = wall.ActiveSpringsB(i).R(SourceStage)
                wall.ActiveSpringsB(i).Rmin(TargetStage) = wall.ActiveSpringsB(i).Rmin(SourceStage)
                wall.ActiveSpringsB(i).Weight(TargetStage) = wall.ActiveSpringsB(i).Weight(SourceStage)
                wall.ActiveSpringsB(i).Rmax(TargetStage) = wall.ActiveSpringsB(i).Rmax(SourceStage)
                wall.ActiveSpringsB(i).Porosity(TargetStage) = wall.ActiveSpringsB(i).Porosity(SourceStage)
                wall.ActiveSpringsB(i).Pressure(TargetStage) = wall.ActiveSpringsB(i).Pressure(SourceStage)
                wall.ActiveSpringsB(i).Flow(TargetStage) = wall.ActiveSpringsB(i).Flow(SourceStage)
                wall.ActiveSpringsB(i).Sv(TargetStage) = wall.ActiveSpringsB(i).Sv(SourceStage)
                wall.ActiveSpringsB(i).XValues(TargetStage) = wall.ActiveSpringsB(i).XValues(SourceStage)
                wall.ActiveSpringsB(i).YValues(TargetStage) = wall.ActiveSpringsB(i).YValues(SourceStage)
                wall.ActiveSpringsB(i).xMin(TargetStage) = wall.ActiveSpringsB(i).xMin(SourceStage)
                wall.ActiveSpringsB(i).xMax(TargetStage) = wall.ActiveSpringsB(i).xMax(SourceStage)
                wall.ActiveSpringsB(i).OCR(TargetStage) = wall.ActiveSpringsB(i).OCR(SourceStage)

                ' The passive sets follow the active ones inside the same Try, so they are only
                ' reached when both active sets copied without error.
                wall.PassiveSpringsA(i).BulkDensity(TargetStage) = wall.PassiveSpringsA(i).BulkDensity(SourceStage)
                wall.PassiveSpringsA(i).Moisture(TargetStage) = wall.PassiveSpringsA(i).Moisture(SourceStage)
                wall.PassiveSpringsA(i).BackPressure(TargetStage) = wall.PassiveSpringsA(i).BackPressure(SourceStage)
                wall.PassiveSpringsA(i).IsActive(TargetStage) = wall.PassiveSpringsA(i).IsActive(SourceStage)
                wall.PassiveSpringsA(i).IsFixed(TargetStage) = wall.PassiveSpringsA(i).IsFixed(SourceStage)
                wall.PassiveSpringsA(i).R(TargetStage) = wall.PassiveSpringsA(i).R(SourceStage)
                wall.PassiveSpringsA(i).Rmin(TargetStage) = wall.PassiveSpringsA(i).Rmin(SourceStage)
                wall.PassiveSpringsA(i).Weight(TargetStage) = wall.PassiveSpringsA(i).Weight(SourceStage)
                wall.PassiveSpringsA(i).Rmax(TargetStage) = wall.PassiveSpringsA(i).Rmax(SourceStage)
                wall.PassiveSpringsA(i).Porosity(TargetStage) = wall.PassiveSpringsA(i).Porosity(SourceStage)
                wall.PassiveSpringsA(i).Pressure(TargetStage) = wall.PassiveSpringsA(i).Pressure(SourceStage)
                wall.PassiveSpringsA(i).Flow(TargetStage) = wall.PassiveSpringsA(i).Flow(SourceStage)
                wall.PassiveSpringsA(i).Sv(TargetStage) = wall.PassiveSpringsA(i).Sv(SourceStage)
                wall.PassiveSpringsA(i).XValues(TargetStage) = wall.PassiveSpringsA(i).XValues(SourceStage)
                wall.PassiveSpringsA(i).YValues(TargetStage) = wall.PassiveSpringsA(i).YValues(SourceStage)
                wall.PassiveSpringsA(i).xMin(TargetStage) = wall.PassiveSpringsA(i).xMin(SourceStage)
                wall.PassiveSpringsA(i).xMax(TargetStage) = wall.PassiveSpringsA(i).xMax(SourceStage)
                wall.PassiveSpringsA(i).OCR(TargetStage) = wall.PassiveSpringsA(i).OCR(SourceStage)

                wall.PassiveSpringsB(i).BulkDensity(TargetStage) = wall.PassiveSpringsB(i).BulkDensity(SourceStage)
                wall.PassiveSpringsB(i).Moisture(TargetStage) = wall.PassiveSpringsB(i).Moisture(SourceStage)
                wall.PassiveSpringsB(i).BackPressure(TargetStage) = wall.PassiveSpringsB(i).BackPressure(SourceStage)
                wall.PassiveSpringsB(i).IsActive(TargetStage) = wall.PassiveSpringsB(i).IsActive(SourceStage)
                wall.PassiveSpringsB(i).IsFixed(TargetStage) = wall.PassiveSpringsB(i).IsFixed(SourceStage)
                wall.PassiveSpringsB(i).R(TargetStage) = wall.PassiveSpringsB(i).R(SourceStage)
                wall.PassiveSpringsB(i).Rmin(TargetStage) = wall.PassiveSpringsB(i).Rmin(SourceStage)
                wall.PassiveSpringsB(i).Weight(TargetStage) = wall.PassiveSpringsB(i).Weight(SourceStage)
                wall.PassiveSpringsB(i).Rmax(TargetStage) = wall.PassiveSpringsB(i).Rmax(SourceStage)
                wall.PassiveSpringsB(i).Porosity(TargetStage) = wall.PassiveSpringsB(i).Porosity(SourceStage)
                wall.PassiveSpringsB(i).Pressure(TargetStage) = wall.PassiveSpringsB(i).Pressure(SourceStage)
                wall.PassiveSpringsB(i).Flow(TargetStage) = wall.PassiveSpringsB(i).Flow(SourceStage)
                wall.PassiveSpringsB(i).Sv(TargetStage) = wall.PassiveSpringsB(i).Sv(SourceStage)
                wall.PassiveSpringsB(i).XValues(TargetStage) = wall.PassiveSpringsB(i).XValues(SourceStage)
                wall.PassiveSpringsB(i).YValues(TargetStage) = wall.PassiveSpringsB(i).YValues(SourceStage)
                wall.PassiveSpringsB(i).xMin(TargetStage) = wall.PassiveSpringsB(i).xMin(SourceStage)
                wall.PassiveSpringsB(i).xMax(TargetStage) = wall.PassiveSpringsB(i).xMax(SourceStage)
                wall.PassiveSpringsB(i).OCR(TargetStage) = wall.PassiveSpringsB(i).OCR(SourceStage)
            Catch ex As Exception

            End Try
        Next
    End Sub

End Module
