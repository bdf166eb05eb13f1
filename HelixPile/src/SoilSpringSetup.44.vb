Partial Module SoilSpringSetup

    ''' <summary>
    ''' Fills the stage column _ANALYSISORDERNumber of BlockM's at-rest arrays. AtRestT holds the
    ''' total vertical stress on the side driven by LeftSurface at the wall X, and AtRestU the side
    ''' driven by RightSurface. AtRestV and ResultsRa are those totals minus WaterPressureO and
    ''' WaterPressureP. Each side is built top-down: a surcharge at node 0, a unit-weight
    ''' integration down the nodes, a ponded-water addition, optional slab stresses and lining
    ''' relief, and finally report lines written to ANError where the spring soil index changes. The
    ''' water-pressure arrays are read, not computed, so they must already hold this stage's values.
    ''' </summary>
    Public Sub Calculate_VerticalStresses_Soil_BASE(ByVal _ANALYSISORDERNumber As Integer,
                                               ByRef BlockM As WallAnalysis.WallSolver,
                                               ByVal Soil As BoringHelpers.Boring,
                                               ByVal LoadsApplied As StageListHelpers.StageSettings,
                                               ByVal flowSet As FlowBoundaryHelpers.FlowSettings,
                                               ByRef InitialPhase As Integer,
                                               ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                                               ByRef Structure_Retaining_All As ProjectInfoHelper.ProjectInfo2,
                                               ByRef S1 As SummaryTableBuilder.DesignSection,
                                               ByRef Current_Building_Phase As Integer,
                                               ByRef UseConstructionStage As Boolean,
                                               ByRef RES_SW1_LNDO_All As SoilCodeDefaults.SoilCodeSet,
                                               ByRef CalculateDeltaStresses As Boolean,
                                               ByRef ANError As FormulaFormatting.FractionBuilder,
                                               ByRef StructureLining As WallAnalysis.RetainingWall,
                                               ByRef constants As CountryLookup.ProjectModel)

        Dim iActiveSoilLayer As Integer = 1
        Dim di As Integer
        Dim _Density As Double
        Dim _LINING_HEIGHT As Double
        Dim _Density_Water As Double = 1 * 10 ^ -05
        ' TopEL starts at the highest node elevation and is overridden in order: by the lining top
        ' when StructureLining is given, then by the anchors' wall-element top for this building
        ' phase. Any exception from the anchor lookup is swallowed, leaving the earlier value in
        ' place.
        Dim TopEL As Double = GeometryHelpers.Array_FindMax(BlockM.RES.EL)
        Dim Ystr As Double
        Dim Ywater As Double
        Dim tmps As Double
        If StructureLining IsNot Nothing Then
            TopEL = StructureLining.Top
        End If
        Try
            If S1.Anchors IsNot Nothing Then
                TopEL = S1.Anchors(0).WallElementsTopEL(StructureLining, S1.Anchors, Current_Building_Phase)
            End If
        Catch ex As Exception
        End Try
        ' All four result arrays are cleared for this stage first. Nodes skipped by the later
        ' conditional steps, such as nodes above the ground or the whole right side when
        ' RightSurface is Nothing, therefore end as zero instead of keeping values from an earlier
        ' call.
        For ei = 0 To BlockM.RES.EL.GetUpperBound(0)
            BlockM.AtRestT(ei, _ANALYSISORDERNumber) = 0.0
            BlockM.AtRestU(ei, _ANALYSISORDERNumber) = 0.0
            BlockM.AtRestV(ei, _ANALYSISORDERNumber) = 0.0
            BlockM.ResultsRa(ei, _ANALYSISORDERNumber) = 0.0
        Next
        ' Unit weights and the ponded-water term are divided by this value, which turns them into
        ' the stress units stored in the arrays. The 1e-5 set at the declaration is replaced here
        ' before any use.
        _Density_Water = BinaryResources.GetDouble(9) / Structure_Retaining_All.Gap
        ' The left ground level is the Y of the last LeftSurface point, while the right side uses
        ' RightSurface(0) through cnt_wall.
        Dim cnt_soil As Integer = LoadsApplied.LeftSurface.GetUpperBound(0)
        Dim cnt_wall As Integer = 0

        ' Ystr is the water level for the left side and Ywater for the right. With a custom water
        ' line both are read from it, at the wall X and at the first right-surface point's X.
        ' Without a right surface, Ywater keeps the wall-X value.
        Ystr = LoadsApplied.WaterData.Z
        Ywater = LoadsApplied.WaterData.PrimaryValue
        If LoadsApplied.WaterData.UseWaterLine Then
            Ystr = LoadsApplied.WaterData.CustomSurface.Y_Surface(BlockM.RES.x)
            Ywater = Ystr
            If LoadsApplied.RightSurface IsNot Nothing Then
                Ywater = LoadsApplied.WaterData.CustomSurface.Y_Surface(LoadsApplied.RightSurface(0).X)
            End If
        End If

        ' Node 0 starts from the surcharge returned by SurfaceCalculations.SVE at TopEL, but only
        ' when TopEL lies below the left ground level. Otherwise node 0 stays at zero and the
        ' integration starts from nothing.
        BlockM.AtRestT(0, _ANALYSISORDERNumber) = 0.0
        If TopEL < LoadsApplied.LeftSurface(LoadsApplied.LeftSurface.GetUpperBound(0)).Y Then
            tmps = SurfaceCalculations.SVE(constants.Slabs, _ANALYSISORDERNumber, BlockM.RES.x, TopEL, Ystr, 0.0, LoadsApplied, Soil, StructureLining, True, InitialPhase, soilLayers, S1, False, UseConstructionStage, SoilCodeDefaults.Columns(0), False, constants)
            BlockM.AtRestT(0, _ANALYSISORDERNumber) += tmps
        End If

        ' When Nlayers is below 1, neither branch runs and every node after node 0 stays at zero.
        If Soil.Nlayers = 1 Then
            iActiveSoilLayer = 1
            Dim nqua As Integer = BlockM.AtRestT.GetUpperBound(0)
            ' Integrates unit weight downward, with elevations falling as the node index rises. A
            ' node above ground stays zero. The first node below ground measures its thickness
            ' from the ground level, not from the node above, through Math.Min. Example: ground 8,
            ' EL(di-1) 10, EL(di) 7 and density 2 give AtRestT(di-1) + 2 × (8 − 7) = AtRestT(di-1)
            ' + 2. Total unit weight applies at or below the water level, dry unit weight above
            ' it.
            For di = 1 To nqua
                BlockM.AtRestT(di, _ANALYSISORDERNumber) = 0.0
                If BlockM.RES.EL(di) <= Ystr Then
                    _Density = soilLayers(Soil.Layers(iActiveSoilLayer).SoilTypeIndex).UnitWeightTotal / _Density_Water
                Else
                    _Density = soilLayers(Soil.Layers(iActiveSoilLayer).SoilTypeIndex).UnitWeightDry / _Density_Water
                End If
                If BlockM.RES.EL(di) < LoadsApplied.LeftSurface(cnt_soil).Y Then
                    BlockM.AtRestT(di, _ANALYSISORDERNumber) = BlockM.AtRestT(di - 1, _ANALYSISORDERNumber) + _Density * (Math.Min(BlockM.RES.EL(di - 1), LoadsApplied.LeftSurface(cnt_soil).Y) - BlockM.RES.EL(di))
                End If
            Next
        ElseIf Soil.Nlayers > 1 Then
            iActiveSoilLayer = 1
            For di = 1 To BlockM.AtRestT.GetUpperBound(0)
                ' The active layer advances by at most one layer per node, when the node drops
                ' below the top EL of the next layer, so layers are read in falling order of EL.
                ' Math.Min keeps the index within 1..Nlayers.
                If iActiveSoilLayer + 1 <= Soil.Nlayers Then
                    If BlockM.RES.EL(di) < Soil.Layers(iActiveSoilLayer + 1).EL Then
                        iActiveSoilLayer += 1
                    End If
                End If
                iActiveSoilLayer = Math.Min(iActiveSoilLayer, Soil.Nlayers)
                If BlockM.RES.EL(di) <= Ystr Then
                    _Density = soilLayers(Soil.Layers(iActiveSoilLayer).SoilTypeIndex).UnitWeightTotal / _Density_Water
                Else
                    _Density = soilLayers(Soil.Layers(iActiveSoilLayer).SoilTypeIndex).UnitWeightDry / _Density_Water
                End If
                If BlockM.RES.EL(di) < LoadsApplied.LeftSurface(cnt_soil).Y Then
                    BlockM.AtRestT(di, _ANALYSISORDERNumber) = BlockM.AtRestT(di - 1, _ANALYSISORDERNumber) + _Density * (Math.Min(BlockM.RES.EL(di - 1), LoadsApplied.LeftSurface(cnt_soil).Y) - BlockM.RES.EL(di))
                End If
            Next
        End If


        ' Ponded water: when the water level is above ground, the first node at or below the water
        ' level starts one pass to NodeCount. Nodes at or above ground take the water pressure
        ' itself, replacing any soil value, and buried nodes gain the weight of the water column.
        ' Example: Ystr 10, ground 8, flowSet.Height 10 and a divisor of 1 add 20 to each buried
        ' node. Exit For ends the search after that single pass.
        If Ystr > LoadsApplied.LeftSurface(cnt_soil).Y Then
            For ei = 1 To BlockM.RES.EL.GetUpperBound(0)
                If BlockM.RES.EL(ei) <= Ystr Then
                    tmps = (Ystr - LoadsApplied.LeftSurface(cnt_soil).Y) * flowSet.Height / _Density_Water
                    For eij = ei To BlockM.NodeCount
                        If BlockM.RES.EL(eij) >= LoadsApplied.LeftSurface(cnt_soil).Y Then
                            BlockM.AtRestT(eij, _ANALYSISORDERNumber) = BlockM.WaterPressureO(eij, _ANALYSISORDERNumber)
                        ElseIf BlockM.RES.EL(eij) < LoadsApplied.LeftSurface(cnt_soil).Y Then
                            BlockM.AtRestT(eij, _ANALYSISORDERNumber) += tmps
                        End If
                    Next
                    Exit For
                End If
            Next
        End If


        ' The right side repeats the left-side steps on AtRestU, using Ywater and the first
        ' right-surface point, but loops to NodeCount instead of the array bound. The whole block
        ' is skipped when RightSurface is Nothing.
        If LoadsApplied.RightSurface IsNot Nothing Then
            BlockM.AtRestU(0, _ANALYSISORDERNumber) = 0.0
            If TopEL < LoadsApplied.RightSurface(0).Y Then
                tmps = SurfaceCalculations.SVE(constants.Slabs, _ANALYSISORDERNumber, LoadsApplied.RightSurface(0).X, TopEL, Ywater, 0.0, LoadsApplied, Soil, StructureLining, True, InitialPhase, soilLayers, S1, False, UseConstructionStage, SoilCodeDefaults.Columns(0), False, constants)
                BlockM.AtRestU(0, _ANALYSISORDERNumber) += tmps
            End If
            Dim nqub As Integer

            If Soil.Nlayers = 1 Then
                iActiveSoilLayer = 1
                nqub = BlockM.NodeCount
                For di = 1 To nqub
                    BlockM.AtRestU(di, _ANALYSISORDERNumber) = 0.0
                    If BlockM.RES.EL(di) <= Ywater Then
                        _Density = soilLayers(Soil.Layers(iActiveSoilLayer).SoilTypeIndex).UnitWeightTotal / _Density_Water
                    Else
                        _Density = soilLayers(Soil.Layers(iActiveSoilLayer).SoilTypeIndex).UnitWeightDry / _Density_Water
                    End If
                    If BlockM.RES.EL(di) < LoadsApplied.RightSurface(cnt_wall).Y Then
                        BlockM.AtRestU(di, _ANALYSISORDERNumber) = BlockM.AtRestU(di - 1, _ANALYSISORDERNumber) + _Density * (Math.Min(BlockM.RES.EL(di - 1), LoadsApplied.RightSurface(cnt_wall).Y) - BlockM.RES.EL(di))
                    End If
                Next
            ElseIf Soil.Nlayers > 1 Then
                iActiveSoilLayer = 1
                nqub = BlockM.NodeCount
                For di = 1 To nqub
                    BlockM.AtRestU(di, _ANALYSISORDERNumber) = 0.0
                    If iActiveSoilLayer + 1 <= Soil.Nlayers Then
                        If BlockM.RES.EL(di) < Soil.Layers(iActiveSoilLayer + 1).EL Then
                            iActiveSoilLayer += 1
                        End If
                    End If
                    iActiveSoilLayer = Math.Min(iActiveSoilLayer, Soil.Nlayers)
                    If BlockM.RES.EL(di) <= Ywater Then
                        _Density = soilLayers(Soil.Layers(iActiveSoilLayer).SoilTypeIndex).UnitWeightTotal / _Density_Water
                    Else
                        _Density = soilLayers(Soil.Layers(iActiveSoilLayer).SoilTypeIndex).UnitWeightDry / _Density_Water
                    End If
                    If BlockM.RES.EL(di) < LoadsApplied.RightSurface(cnt_wall).Y Then
                        BlockM.AtRestU(di, _ANALYSISORDERNumber) = BlockM.AtRestU(di - 1, _ANALYSISORDERNumber) + _Density * (Math.Min(BlockM.RES.EL(di - 1), LoadsApplied.RightSurface(cnt_wall).Y) - BlockM.RES.EL(di))
                    End If
                Next
            End If

            ' Unlike the left pass, this search starts at node 0, so node 0 itself can be replaced
            ' by WaterPressureP.
            If Ywater > LoadsApplied.RightSurface(cnt_wall).Y Then
                nqub = BlockM.NodeCount
                For ei = 0 To nqub
                    If BlockM.RES.EL(ei) <= Ywater Then
                        tmps = (Ywater - LoadsApplied.RightSurface(cnt_wall).Y) * flowSet.Height / _Density_Water
                        For eij = ei To BlockM.NodeCount
                            If BlockM.RES.EL(eij) >= LoadsApplied.RightSurface(cnt_wall).Y Then
                                BlockM.AtRestU(eij, _ANALYSISORDERNumber) = BlockM.WaterPressureP(eij, _ANALYSISORDERNumber)
                            ElseIf BlockM.RES.EL(eij) < LoadsApplied.RightSurface(cnt_wall).Y Then
                                BlockM.AtRestU(eij, _ANALYSISORDERNumber) = BlockM.AtRestU(eij, _ANALYSISORDERNumber) + tmps
                            End If
                        Next
                        Exit For
                    End If
                Next
            End If
        End If

        ' Slab stresses at each node's elevation are added to both sides: the left at the wall X,
        ' the right at the first right-surface X. The report lines use the values held after the
        ' last node only, and are written only when positive.
        If CalculateDeltaStresses Then

            Dim Stress_SVE_left As Double
            Dim Stress_SVE_right As Double

            If LoadsApplied.RightSurface IsNot Nothing Then
                Dim imaxje As Integer = BlockM.NodeCount()
                For ie = 0 To imaxje
                    Stress_SVE_left = SummaryTableBuilder.Slab_VerticalStressAtXZ(_ANALYSISORDERNumber, BlockM.RES.x, BlockM.RES.EL(ie), S1, RES_SW1_LNDO_All, constants.Slabs)
                    Stress_SVE_right = SummaryTableBuilder.Slab_VerticalStressAtXZ(_ANALYSISORDERNumber, LoadsApplied.RightSurface(0).X, BlockM.RES.EL(ie), S1, RES_SW1_LNDO_All, constants.Slabs)
                    BlockM.AtRestT(ie, _ANALYSISORDERNumber) += Stress_SVE_left
                    BlockM.AtRestU(ie, _ANALYSISORDERNumber) += Stress_SVE_right
                Next
                If Stress_SVE_left > 0.0# Then
                    ANError.Add_SimpleEqual("ΔSVE,left", "DELTA", Math.Round(Stress_SVE_left, 2), S1.ProjectInfo.Grade)
                End If
                If Stress_SVE_right > 0.0# Then
                    ANError.Add_SimpleEqual("ΔSVE  ,right", "DELTA", Math.Round(Stress_SVE_right, 2), S1.ProjectInfo.Grade)
                End If
            Else
                ' Without a right surface, the wall-X slab stress goes into both AtRestT and
                ' AtRestU. Stress_SVE_right keeps its default of zero in this branch, so only the
                ' left line can be reported.
                Dim imaxje As Integer = BlockM.NodeCount
                For ie = 0 To imaxje
                    Stress_SVE_left = SummaryTableBuilder.Slab_VerticalStressAtXZ(_ANALYSISORDERNumber, BlockM.RES.x, BlockM.RES.EL(ie), S1, RES_SW1_LNDO_All, constants.Slabs)
                    BlockM.AtRestT(ie, _ANALYSISORDERNumber) += Stress_SVE_left
                    BlockM.AtRestU(ie, _ANALYSISORDERNumber) += Stress_SVE_left
                Next
                If Stress_SVE_left > 0.0# Then
                    ANError.Add_SimpleEqual("ΔSVE,left", "DELTA", Math.Round(Stress_SVE_left, 2), S1.ProjectInfo.Grade)
                End If
                If Stress_SVE_right > 0.0# Then
                    ANError.Add_SimpleEqual("ΔSVE  ,right", "DELTA", Math.Round(Stress_SVE_left, 2), S1.ProjectInfo.Grade)
                End If
            End If
        End If

        ' Lining relief subtracts a water-column term from nodes at or below both the water level
        ' and that side's ground level. Example: Ystr 10, left ground 8, flowSet.Height 10 and Gap
        ' 1 subtract 20 from each such node. A water level at or below ground gives zero, and
        ' nothing changes. This term is multiplied by Gap, while the ponded-water term above is
        ' divided by _Density_Water.
        If LoadsApplied.WaterData.UseLining Then

            ANError.Add_SimpleText("--Lining:")
            If LoadsApplied.LeftSideLining Then

                ANError.Add_SimpleText("-Left side")
                Dim ELB = LoadsApplied.LeftSurface(LoadsApplied.LeftSurface.GetUpperBound(0)).Y
                _LINING_HEIGHT = Ystr - ELB
                _LINING_HEIGHT = Math.Max(_LINING_HEIGHT, 0.0#)
                _LINING_HEIGHT = _LINING_HEIGHT * flowSet.Height * Structure_Retaining_All.Gap

                If _LINING_HEIGHT > 0.0# Then
                    Dim imaxje As Integer = BlockM.NodeCount()
                    For ie = 0 To imaxje
                        If BlockM.RES.EL(ie) <= Ystr And BlockM.RES.EL(ie) <= ELB Then
                            BlockM.AtRestT(ie, _ANALYSISORDERNumber) += -_LINING_HEIGHT
                        End If
                    Next
                End If
            End If

            If LoadsApplied.RightSideLining Then

                ANError.Add_SimpleText("-Rigth side")
                ' RightSurface(0) is read here without a Nothing check, so RightSideLining needs a
                ' right surface.
                Dim ELB = LoadsApplied.RightSurface(0).Y
                _LINING_HEIGHT = Ywater - ELB
                _LINING_HEIGHT = Math.Max(_LINING_HEIGHT, 0.0#)
                _LINING_HEIGHT = _LINING_HEIGHT * flowSet.Height * Structure_Retaining_All.Gap

                If _LINING_HEIGHT > 0.0# Then
                    Dim imaxje As Integer = BlockM.NodeCount
                    For ie = 0 To imaxje
                        If BlockM.RES.EL(ie) <= Ywater And BlockM.RES.EL(ie) <= ELB Then
                            BlockM.AtRestU(ie, _ANALYSISORDERNumber) += -_LINING_HEIGHT
                        End If
                    Next
                End If
            End If
        End If

        ' iLeft and iRight start from the soil indices of the first A springs. The report loop
        ' compares the B springs against them, so a block of report lines appears only where the
        ' soil index changes or at the last node.
        Dim iCurrSoilLay As Integer = 0
        Dim iLeft As Integer = BlockM.ActiveSpringsA(iCurrSoilLay).SoilIndex(_ANALYSISORDERNumber)
        Dim iRight As Integer = BlockM.PassiveSpringsA(iCurrSoilLay).SoilIndex(_ANALYSISORDERNumber)

        If LoadsApplied.RightSurface IsNot Nothing Then
            Dim imaxje = BlockM.NodeCount()
            For ie = 0 To imaxje
                ' Effective stress on each side is the total stress minus that side's water
                ' pressure.
                BlockM.AtRestV(ie, _ANALYSISORDERNumber) = BlockM.AtRestT(ie, _ANALYSISORDERNumber) - BlockM.WaterPressureO(ie, _ANALYSISORDERNumber)
                BlockM.ResultsRa(ie, _ANALYSISORDERNumber) = BlockM.AtRestU(ie, _ANALYSISORDERNumber) - BlockM.WaterPressureP(ie, _ANALYSISORDERNumber)
                ' The Or makes the last node always a candidate. A block is written only when the
                ' effective value is nonzero, but iLeft is updated whenever the condition holds,
                ' even if nothing is written.
                If BlockM.ActiveSpringsB(ie).SoilIndex(_ANALYSISORDERNumber) <> iLeft Or ie = BlockM.NodeCount Then
                    If BlockM.AtRestV(ie, _ANALYSISORDERNumber) <> 0.0 Then
                        ANError.Add_SimpleText("EL: " & Math.Round(BlockM.RES.EL(ie), 2) & " (" & S1.ProjectInfo.Panel)
                        ANError.Add_SimpleEqual("-" & GeometryHelpers.ConfigTextFour, "", Math.Round(BlockM.AtRestT(ie, _ANALYSISORDERNumber), 2), S1.ProjectInfo.Grade)
                        ANError.Add_SimpleEqual(" " & FhwaGec8Module.σΔN_SVE0, "", Math.Round(BlockM.WaterPressureO(ie, _ANALYSISORDERNumber), 2), S1.ProjectInfo.Grade)
                        ANError.Add_TwoParameterSubtract(GeometryHelpers.ConfigTextFour, "", GeometryHelpers.ConfigTextFour, "", FhwaGec8Module.σΔN_SVE_1, "", Math.Round(BlockM.AtRestV(ie, _ANALYSISORDERNumber), 2), S1.ProjectInfo.Grade)
                    End If
                    iLeft = BlockM.ActiveSpringsB(ie).SoilIndex(_ANALYSISORDERNumber)
                End If
                If BlockM.PassiveSpringsB(ie).SoilIndex(_ANALYSISORDERNumber) <> iRight Or ie = BlockM.NodeCount Then
                    If BlockM.ResultsRa(ie, _ANALYSISORDERNumber) <> 0.0 Then
                        ANError.Add_SimpleText("EL: " & Math.Round(BlockM.RES.EL(ie), 2) & " (" & S1.ProjectInfo.Panel)
                        ANError.Add_SimpleEqual("" & GeometryHelpers.ConfigTextFour, "", Math.Round(BlockM.AtRestU(ie, _ANALYSISORDERNumber), 2), S1.ProjectInfo.Grade)
                        ANError.Add_SimpleEqual(FhwaGec8Module.σΔN_SVE0_1, "", Math.Round(BlockM.WaterPressureP(ie, _ANALYSISORDERNumber), 2), S1.ProjectInfo.Grade)
                        ANError.Add_TwoParameterSubtract(GeometryHelpers.ConfigTextFour, "", GeometryHelpers.ConfigTextFour, "", FhwaGec8Module.σΔN_SVE_1, "", Math.Round(BlockM.ResultsRa(ie, _ANALYSISORDERNumber), 2), S1.ProjectInfo.Grade)
                    End If
                    iRight = BlockM.PassiveSpringsB(ie).SoilIndex(_ANALYSISORDERNumber)
                End If
            Next
        Else
            ' With no right surface only AtRestV is derived, and ResultsRa keeps the zero set at
            ' the start.
            Dim imaxje = BlockM.NodeCount()
            For ie = 0 To imaxje
                BlockM.AtRestV(ie, _ANALYSISORDERNumber) = BlockM.AtRestT(ie, _ANALYSISORDERNumber) - BlockM.WaterPressureO(ie, _ANALYSISORDERNumber)

                If BlockM.ActiveSpringsB(ie).SoilIndex(_ANALYSISORDERNumber) <> iLeft Or ie = BlockM.NodeCount Then
                    If BlockM.AtRestV(ie, _ANALYSISORDERNumber) <> 0.0 Then
                        ANError.Add_SimpleText("EL: " & Math.Round(BlockM.RES.EL(ie), 2) & " (" & S1.ProjectInfo.Panel)
                        ANError.Add_SimpleEqual("-" & GeometryHelpers.ConfigTextFour, "", Math.Round(BlockM.AtRestT(ie, _ANALYSISORDERNumber), 2), S1.ProjectInfo.Grade)
                        ANError.Add_SimpleEqual(" " & FhwaGec8Module.σΔN_SVE0, "", Math.Round(BlockM.WaterPressureO(ie, _ANALYSISORDERNumber), 2), S1.ProjectInfo.Grade)
                        ANError.Add_TwoParameterSubtract(GeometryHelpers.ConfigTextFour, "", GeometryHelpers.ConfigTextFour, "", FhwaGec8Module.σΔN_SVE_1, "", Math.Round(BlockM.AtRestV(ie, _ANALYSISORDERNumber), 2), S1.ProjectInfo.Grade)
                    End If
                    iLeft = BlockM.ActiveSpringsB(ie).SoilIndex(_ANALYSISORDERNumber)
                End If
            Next
        End If

    End Sub
End Module
