'-------------------------------------------------------------------------
Partial Module SoilSpringSetup
    ''' <summary>
    ''' Computes vertical soil stresses for one stage by choosing between a single-boring base
    ''' routine and a split left/right calculation. Every ByRef argument is forwarded to whichever
    ''' routine runs, so changes those routines make reach the caller.
    ''' </summary>
    Public Sub Calculate_VerticalStresses_Soil(ByVal _stageIndex As Integer, ByRef _wall As WallAnalysis.RetainingWall, ByRef _boring As BoringHelpers.Boring, _
                                                     ByRef _stageData As StageListHelpers.StageSettings, ByRef _flowSettings As FlowBoundaryHelpers.FlowSettings, _
                                                   ByRef _JumpWall As Integer, ByRef _checkred As List(Of EarthPressure.SoilLayer2), ByRef _calgeo As ProjectInfoHelper.ProjectInfo2, ByRef _allCal As SummaryTableBuilder.DesignSection, _
                                                   ByRef _JumpTime As Integer, ByRef _is_oneShoringForce As Boolean, ByRef _rainfall As SoilCodeDefaults.SoilCodeSet, ByRef _is_ForceKickoutStage As Boolean, _
                                                   ByRef _HardForceTranBoringData As FormulaFormatting.FractionBuilder, ByRef _preload As WallAnalysis.WallSolver, ByRef _overlay As CountryLookup.ProjectModel)
        ' When _is_oneShoringForce is False, the supplied _boring is the soil source. Otherwise,
        ' borings are generated from the section's surface lines in the Else branch.
        If _is_oneShoringForce = False Then
            ' With no soil zones there is nothing to vary between the two sides, so the base
            ' routine works from the one boring.
            If _allCal.SoilZones.Count = 0 Then
                Calculate_VerticalStresses_Soil_BASE(_stageIndex, _preload, _boring, _stageData, _flowSettings, _JumpWall, _checkred, _calgeo, _allCal, _JumpTime, _is_oneShoringForce, _rainfall, _is_ForceKickoutStage, _
                                                              _HardForceTranBoringData, _wall, _overlay)
            Else
                ' Separate left and right borings are built and filled by copying, so zone
                ' adjustments on one side touch neither the other side nor the caller's _boring.
                ' The constructor and CopyTo flags come from BinaryResources.
                Dim LeftBoring As BoringHelpers.Boring = New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                Dim RightBoring As BoringHelpers.Boring = New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                _boring.CopyTo(LeftBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                _boring.CopyTo(RightBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

                ' The left boring is adjusted at the wall's X and the right boring at the X of an
                ' entry in _stageData.RightSurface. Each side therefore reflects the zones found
                ' at its own location.
                SoilModel.SoilZone.AdjustBoringForZones(LeftBoring, _stageIndex, _wall.X, _checkred, _allCal.SoilZones)
                SoilModel.SoilZone.AdjustBoringForZones(RightBoring, _stageIndex, _stageData.RightSurface(BinaryResources.GetInt(1)).X, _checkred, _allCal.SoilZones)

                ' The left side is computed before the right, and both calls share the same stage,
                ' section and wall objects.
                Calculate_VerticalStresses_SoilLeftSide(_stageIndex, _preload, LeftBoring, _stageData, _flowSettings, _JumpWall, _checkred, _calgeo, _allCal, _JumpTime, _is_oneShoringForce,
                                                        _rainfall, _is_ForceKickoutStage, _HardForceTranBoringData, _wall, _overlay)
                Calculate_VerticalStresses_SoilRightSide(_stageIndex, _preload, RightBoring, _stageData, _flowSettings, _JumpWall, _checkred, _calgeo, _allCal, _JumpTime, _is_oneShoringForce,
                                                         _rainfall, _is_ForceKickoutStage, _HardForceTranBoringData, _wall, _overlay)
            End If

        Else

            ' For an RT wall whose surface-line count passes the resource-supplied threshold, a
            ' custom-line recalculation replaces the whole left/right path. It uses the tie rods
            ' of the wall selected by _JumpTime.
            If _wall.UseRT_Wall AndAlso (_allCal.SurfaceLines.Count - BinaryResources.GetInt(0)) > BinaryResources.GetInt(1) Then
                WallStressCalculator.RT_Wall_RecalSVE_BaseCustomLine(_allCal.Walls(_JumpTime).TieRods, _preload, _checkred, _stageIndex, _stageData, _allCal, _JumpTime, _wall, _overlay)
                ' Returning here keeps the generated-boring path below from running a second
                ' stress calculation for this stage.
                Return
            End If

            ' In this branch the borings are not copied from _boring, which is never read here.
            ' They are filled from the surface lines instead.
            Dim LeftBoring As BoringHelpers.Boring = New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            Dim RightBoring As BoringHelpers.Boring = New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            Dim SurfaceL As SurfaceLineModule.SurfaceLine = New SurfaceLineModule.SurfaceLine
            ' The same generator runs at two X positions: the wall's X for the left boring and the
            ' right-surface point's X for the right boring.
            Call SurfaceL.GenerateEquivalentBoringAtX(_stageIndex, _wall.X, _allCal, LeftBoring, _
                    _checkred, _overlay)
            Call SurfaceL.GenerateEquivalentBoringAtX(_stageIndex, _stageData.RightSurface(BinaryResources.GetInt(1)).X, _allCal, RightBoring, _
                    _checkred, _overlay)

            ' Zones are applied on top of the generated borings, the same way as in the
            ' copied-boring branch.
            SoilModel.SoilZone.AdjustBoringForZones(LeftBoring, _stageIndex, _wall.X, _checkred, _allCal.SoilZones)
            SoilModel.SoilZone.AdjustBoringForZones(RightBoring, _stageIndex, _stageData.RightSurface(BinaryResources.GetInt(1)).X, _checkred, _allCal.SoilZones)

            ' Again the left side is computed first and then the right, each from its own adjusted
            ' boring.
            Calculate_VerticalStresses_SoilLeftSide(_stageIndex, _preload, LeftBoring, _stageData, _flowSettings, _JumpWall, _checkred, _calgeo, _allCal, _JumpTime, _is_oneShoringForce,
                                                     _rainfall, _is_ForceKickoutStage, _HardForceTranBoringData, _wall, _overlay)
            Calculate_VerticalStresses_SoilRightSide(_stageIndex, _preload, RightBoring, _stageData, _flowSettings, _JumpWall, _checkred, _calgeo, _allCal, _JumpTime, _is_oneShoringForce,
                                                     _rainfall, _is_ForceKickoutStage, _HardForceTranBoringData, _wall, _overlay)
        End If

    End Sub
End Module
'-------------------------------------------------------------------------
