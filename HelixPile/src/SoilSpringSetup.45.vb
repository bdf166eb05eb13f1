Partial Module SoilSpringSetup

    ''' <summary>
    ''' Left-side counterpart of the base routine, working on one stage column of BC. It fills
    ''' AtRestT from a surcharge at node 0, a unit-weight integration down to the array's last node,
    ''' ponded water, slab stresses and lining relief. It then sets AtRestV = AtRestT −
    ''' WaterPressureO and writes report lines to oReport. Only AtRestT and AtRestV are cleared
    ''' here; AtRestU and ResultsRa are left to the right-side routine. WaterPressureO is read, not
    ''' computed, so it must already hold this stage's values.
    ''' </summary>
    Public Sub Calculate_VerticalStresses_SoilLeftSide(StageIndex As Integer, ByRef BC As WallAnalysis.WallSolver, ByRef Cs As BoringHelpers.Boring, ByRef EX As StageListHelpers.StageSettings, ByRef FWL As FlowBoundaryHelpers.FlowSettings, ByRef gwCounter As Integer, ByRef cG As List(Of EarthPressure.SoilLayer2), ByRef MAN As ProjectInfoHelper.ProjectInfo2, ByRef MF As SummaryTableBuilder.DesignSection, ByRef PHItoE As Integer, ByRef MSFflag As Boolean, ByRef UseGroundwaterSeepageFlag As SoilCodeDefaults.SoilCodeSet, ByRef shoMSFsettings As Boolean, ByRef oReport As FormulaFormatting.FractionBuilder, ByRef DX As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel)
        Dim phi As New PhiStringTable
        '---------------------------------------------------------------------------------------------------Calculate Vertical stresses on wall
        Dim i As Integer
        Dim j As Integer
        Dim iL As Integer = 1
        Dim SoilIndex As Integer
        Dim nL As Integer
        Dim LayerStress As Double
        Dim dStress As Double
        Dim LoadFactor As Double = BinaryResources.GetDouble(86)
        Dim Toe As Double
        Dim ExcavationTopEL As Double = DX.Top
        Dim GroundSurfaceLevel As Double
        ' ExcavationTopEL falls back to DX.Top when the anchor lookup throws, for example when
        ' MF.Anchors is Nothing or empty.
        Try
            Dim nStages As Integer = MF.Anchors.Count - 1
            ExcavationTopEL = MF.Anchors(0).WallElementsTopEL(DX, MF.Anchors, PHItoE)
        Catch exc As Exception
            ExcavationTopEL = DX.Top

        End Try
        For i = 0 To BC.RES.EL.GetUpperBound(0)
            BC.AtRestT(i, StageIndex) = 0.0#
            BC.AtRestV(i, StageIndex) = 0.0#
        Next i
        ' Unit weights and the ponded-water term are divided by LoadFactor. The value read at its
        ' declaration is replaced here before any use.
        LoadFactor = BinaryResources.GetDouble(9) / MAN.Gap
        ' nL is the last LeftSurface index, so the left ground level is that point's Y.
        ' GroundSurfaceLevel is the left water level, taken from WaterData.Z or from the custom
        ' water line at the wall X.
        nL = EX.LeftSurface.GetUpperBound(0)
        GroundSurfaceLevel = EX.WaterData.Z
        If EX.WaterData.UseWaterLine = True Then GroundSurfaceLevel = EX.WaterData.CustomSurface.Y_Surface(BC.RES.x)
        BC.AtRestT(0, StageIndex) = 0.0#
        BC.AtRestT(0, StageIndex) = 0.0#
        ' Node 0 gets the SVE surcharge only when the excavation top is below the left ground
        ' level.
        If ExcavationTopEL < EX.LeftSurface(EX.LeftSurface.GetUpperBound(0)).Y Then
            LayerStress = SurfaceCalculations.SVE(Project.Slabs, StageIndex, BC.RES.x, ExcavationTopEL, GroundSurfaceLevel, 0.0#, EX, Cs, DX, True, gwCounter, cG, MF, False, MSFflag, SoilCodeDefaults.Columns(0), False, Project)
            BC.AtRestT(0, StageIndex) += LayerStress
        End If
        ' Neither case matches when Nlayers is below 1, leaving all nodes after node 0 at zero.
        Select Case Cs.Nlayers
            Case 1
                iL = 1
                ' Stress accumulates node by node as elevations fall. Nodes above ground stay
                ' zero, and the first buried node counts its thickness from the ground level via
                ' Math.Min. Example: ground 8, EL(i-1) 10, EL(i) 7 and dStress 2 add 2 × (8 − 7) =
                ' 2 to the value of the node above. Total unit weight applies at or below
                ' GroundSurfaceLevel, dry unit weight above it.
                For i = 1 To BC.AtRestT.GetUpperBound(0)
                    BC.AtRestT(i, StageIndex) = 0.0#
                    If BC.RES.EL(i) <= GroundSurfaceLevel Then
                        dStress = cG(Cs.Layers(iL).SoilTypeIndex).UnitWeightTotal / LoadFactor
                    Else
                        dStress = cG(Cs.Layers(iL).SoilTypeIndex).UnitWeightDry / LoadFactor
                    End If
                    If BC.RES.EL(i) < EX.LeftSurface(nL).Y Then
                        BC.AtRestT(i, StageIndex) = BC.AtRestT(i - 1, StageIndex) + dStress * (Math.Min(BC.RES.EL(i - 1), EX.LeftSurface(nL).Y) - BC.RES.EL(i))
                    End If
                Next i
            Case Is > 1
                iL = 1
                For i = 1 To BC.AtRestT.GetUpperBound(0)
                    ' The layer index steps by at most one per node, when the node falls below the
                    ' next layer's top EL, and is kept within 1..Nlayers.
                    If iL + 1 <= Cs.Nlayers Then
                        If BC.RES.EL(i) < Cs.Layers(iL + 1).EL Then
                            iL = iL + 1
                        End If
                    End If
                    iL = Math.Min(iL, Cs.Nlayers)
                    If BC.RES.EL(i) <= GroundSurfaceLevel Then
                        dStress = cG(Cs.Layers(iL).SoilTypeIndex).UnitWeightTotal / LoadFactor
                    Else
                        dStress = cG(Cs.Layers(iL).SoilTypeIndex).UnitWeightDry / LoadFactor
                    End If
                    If BC.RES.EL(i) < EX.LeftSurface(nL).Y Then
                        BC.AtRestT(i, StageIndex) = BC.AtRestT(i - 1, StageIndex) + dStress * (Math.Min(BC.RES.EL(i - 1), EX.LeftSurface(nL).Y) - BC.RES.EL(i))
                    End If
                Next i
        End Select

        ' When water stands above ground, the first node at or below the water level starts one
        ' pass. Nodes at or above ground take WaterPressureO outright, and buried nodes gain
        ' (water level − ground) × FWL.Height / LoadFactor. Example: water 10, ground 8, Height 10
        ' and LoadFactor 1 give +20.
        If GroundSurfaceLevel > EX.LeftSurface(nL).Y Then
            For i = 1 To BC.RES.EL.GetUpperBound(0)
                If BC.RES.EL(i) <= GroundSurfaceLevel Then
                    LayerStress = (GroundSurfaceLevel - EX.LeftSurface(nL).Y) * FWL.Height / LoadFactor
                    For j = i To BC.NodeCount()
                        If BC.RES.EL(j) >= EX.LeftSurface(nL).Y Then
                            BC.AtRestT(j, StageIndex) = BC.WaterPressureO(j, StageIndex)
                        ElseIf BC.RES.EL(j) < EX.LeftSurface(nL).Y Then
                            BC.AtRestT(j, StageIndex) = BC.AtRestT(j, StageIndex) + LayerStress
                        End If
                    Next j
                    Exit For
                End If
            Next i
        End If
        ' Slab stress at each node's elevation, at the wall X, is added to AtRestT. Only the last
        ' node's value is reported, and only when it is positive.
        If shoMSFsettings = True Then
            Dim VertSt_Slab As Double
            For j = 0 To BC.NodeCount()
                VertSt_Slab = SummaryTableBuilder.Slab_VerticalStressAtXZ(StageIndex, BC.RES.x, BC.RES.EL(j), MF, UseGroundwaterSeepageFlag, Project.Slabs)
                BC.AtRestT(j, StageIndex) += VertSt_Slab
            Next
            If VertSt_Slab > 0.0# Then oReport.Add_SimpleEqual("Slab_VerticalStressAtXZ", "d_Total_Verticat_Stress", Math.Round(VertSt_Slab, 2), MF.ProjectInfo.c)
        End If
        '--------------------------------------------------------------------------------------------------Add lining thickness  
        If EX.WaterData.UseLining = True Then
            ' Lining relief applies only when EX.fm is also True. The term max(water level −
            ' ground, 0) × FWL.Height × MAN.Gap is subtracted from nodes at or below both levels.
            ' With the water at or below ground the term is zero, and nothing changes.
            oReport.Add_SimpleText("Add Lining Pressure")
            If EX.fm = True Then
                oReport.Add_SimpleText("Excavation Slab is lined")
                Toe = EX.LeftSurface(EX.LeftSurface.GetUpperBound(0)).Y
                LayerStress = GroundSurfaceLevel - Toe
                LayerStress = Math.Max(LayerStress, 0.0#)
                LayerStress = LayerStress * FWL.Height * MAN.Gap
                If LayerStress > 0.0# Then
                    For j = 0 To BC.NodeCount()
                        If BC.RES.EL(j) <= GroundSurfaceLevel And BC.RES.EL(j) <= Toe Then
                            BC.AtRestT(j, StageIndex) += -LayerStress
                        End If
                    Next j
                End If
            End If
        End If
        ' A report block is written where a node's active-spring soil index differs from nL, or at
        ' the last node, and only if its effective stress is nonzero. nL then takes that soil
        ' index, so the next block waits for the next change.
        j = 0
        SoilIndex = BC.ActiveSpringsA(j).SoilIndex(StageIndex)
        For j = 0 To BC.NodeCount()
            BC.AtRestV(j, StageIndex) = BC.AtRestT(j, StageIndex) - BC.WaterPressureO(j, StageIndex)
            If BC.ActiveSpringsB(j).SoilIndex(StageIndex) <> nL Or j = BC.NodeCount() Then
                If BC.AtRestV(j, StageIndex) <> 0.0# Then
                    oReport.Add_SimpleText("Vertical Stress at EL. " & vbTab & Math.Round(BC.RES.EL(j), 2) & " [ " & MF.ProjectInfo.pan)
                    oReport.Add_SimpleEqual(ePar.VerticalStress & GeometryHelpers.ConfigTextFour, phi.Sigma & "v" & "(i)", Math.Round(BC.AtRestT(j, StageIndex), 2), MF.ProjectInfo.c)
                    oReport.Add_SimpleEqual(ePar.VerticalStressIni, phi.Sigma & "v' - " & phi.Gamma & "'.Z", Math.Round(BC.WaterPressureO(j, StageIndex), 2), MF.ProjectInfo.c)
                    oReport.Add_TwoParameterSubtract(GeometryHelpers.ConfigTextFour, ePar.VerticalStressInc, GeometryHelpers.ConfigTextFour, phi.Sigma & "v" & "(i)", ePar.VerticalStress & "(i) - " & ePar.VerticalStressIni, phi.Sigma & "v' - " & phi.Gamma & "'.Z", Math.Round(BC.AtRestV(j, StageIndex), 2), MF.ProjectInfo.c)
                End If
                nL = BC.ActiveSpringsB(j).SoilIndex(StageIndex)
            End If
        Next j
    End Sub

    ''' <summary>
    ''' Right-side counterpart: it clears and fills AtRestU and ResultsRa for the stage. The first
    ''' RightSurface point serves as the ground, and its X is used for the surcharge and the custom
    ''' water line; WaterData.PrimaryValue is the water level. RightSurface must hold at least one
    ''' point, since it is read without a check. WaterPressureP is read, not computed, so it must
    ''' already hold this stage's values.
    ''' </summary>
    Public Sub Calculate_VerticalStresses_SoilRightSide(StageIndex As Integer, ByRef BC As WallAnalysis.WallSolver, ByRef Cs As BoringHelpers.Boring, ByRef EX As StageListHelpers.StageSettings, ByRef FWL As FlowBoundaryHelpers.FlowSettings, ByRef gwCounter As Integer, ByRef cG As List(Of EarthPressure.SoilLayer2), ByRef MAN As ProjectInfoHelper.ProjectInfo2, ByRef MF As SummaryTableBuilder.DesignSection, ByRef PHItoE As Integer, ByRef MSFflag As Boolean, ByRef UseGroundwaterSeepageFlag As SoilCodeDefaults.SoilCodeSet, ByRef shoMSFsettings As Boolean, ByRef oReport As FormulaFormatting.FractionBuilder, ByRef DX As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel)
        Dim phi As New PhiStringTable
        '---------------------------------------------------------------------------------------------------Calculate Vertical stresses on wall
        Dim i As Integer
        Dim j As Integer
        Dim iL As Integer = 1
        Dim SoilIndex As Integer
        Dim nR As Integer
        Dim LayerStress As Double
        Dim dStress As Double
        Dim LoadFactor As Double = BinaryResources.GetDouble(86)
        Dim Toe As Double
        Dim ExcavationTopEL As Double = DX.Top
        Dim GroundSurfaceLevel As Double
        Try
            Dim nStages As Integer = MF.Anchors.Count - 1
            ExcavationTopEL = MF.Anchors(0).WallElementsTopEL(DX, MF.Anchors, PHItoE)
        Catch exc As Exception
            ExcavationTopEL = DX.Top

        End Try
        For i = 0 To BC.RES.EL.GetUpperBound(0)
            BC.AtRestU(i, StageIndex) = 0.0#
            BC.ResultsRa(i, StageIndex) = 0.0#
        Next i
        LoadFactor = BinaryResources.GetDouble(9) / MAN.Gap
        ' nR fixes the right ground at RightSurface(0), while the left side takes the last
        ' LeftSurface point.
        nR = 0
        GroundSurfaceLevel = EX.WaterData.PrimaryValue
        If EX.WaterData.UseWaterLine = True Then GroundSurfaceLevel = EX.WaterData.CustomSurface.Y_Surface(EX.RightSurface(0).X)
        BC.AtRestU(0, StageIndex) = 0.0#
        ' Node 0 gets the SVE surcharge, evaluated at the right-surface X, only when the
        ' excavation top is below the right ground.
        If ExcavationTopEL < EX.RightSurface(0).Y Then
            LayerStress = SurfaceCalculations.SVE(Project.Slabs, StageIndex, EX.RightSurface(0).X, ExcavationTopEL, GroundSurfaceLevel, 0.0#, EX, Cs, DX, True, gwCounter, cG, MF, False, MSFflag, SoilCodeDefaults.Columns(0), False, Project)
            BC.AtRestU(0, StageIndex) += LayerStress
        End If
        Select Case Cs.Nlayers
            Case 1
                iL = 1
                ' The integration runs to NodeCount as the last node instead of to the array
                ' bound. It uses the same Math.Min rule for the first buried node and the same
                ' one-step layer advance as the left side.
                For i = 1 To BC.NodeCount()
                    BC.AtRestU(i, StageIndex) = 0.0#
                    If BC.RES.EL(i) <= GroundSurfaceLevel Then
                        dStress = cG(Cs.Layers(iL).SoilTypeIndex).UnitWeightTotal / LoadFactor
                    Else
                        dStress = cG(Cs.Layers(iL).SoilTypeIndex).UnitWeightDry / LoadFactor
                    End If
                    If BC.RES.EL(i) < EX.RightSurface(nR).Y Then
                        BC.AtRestU(i, StageIndex) = BC.AtRestU(i - 1, StageIndex) + dStress * (Math.Min(BC.RES.EL(i - 1), EX.RightSurface(nR).Y) - BC.RES.EL(i))
                    End If
                Next i
            Case Is > 1
                iL = 1
                For i = 1 To BC.NodeCount()
                    BC.AtRestU(i, StageIndex) = 0.0#
                    If iL + 1 <= Cs.Nlayers Then
                        If BC.RES.EL(i) < Cs.Layers(iL + 1).EL Then
                            iL = iL + 1
                        End If
                    End If
                    iL = Math.Min(iL, Cs.Nlayers)
                    If BC.RES.EL(i) <= GroundSurfaceLevel Then
                        dStress = cG(Cs.Layers(iL).SoilTypeIndex).UnitWeightTotal / LoadFactor
                    Else
                        dStress = cG(Cs.Layers(iL).SoilTypeIndex).UnitWeightDry / LoadFactor
                    End If
                    If BC.RES.EL(i) < EX.RightSurface(nR).Y Then
                        BC.AtRestU(i, StageIndex) = BC.AtRestU(i - 1, StageIndex) + dStress * (Math.Min(BC.RES.EL(i - 1), EX.RightSurface(nR).Y) - BC.RES.EL(i))
                    End If
                Next i
        End Select

        ' Ponded water on the right: the search starts at node 0, so node 0 itself can take
        ' WaterPressureP when it is at or above ground. Buried nodes gain (water level − ground) ×
        ' FWL.Height / LoadFactor.
        If GroundSurfaceLevel > EX.RightSurface(nR).Y Then
            For i = 0 To BC.NodeCount()
                If BC.RES.EL(i) <= GroundSurfaceLevel Then
                    LayerStress = (GroundSurfaceLevel - EX.RightSurface(nR).Y) * FWL.Height / LoadFactor
                    For j = i To BC.NodeCount()
                        If BC.RES.EL(j) >= EX.RightSurface(nR).Y Then
                            BC.AtRestU(j, StageIndex) = BC.WaterPressureP(j, StageIndex)
                        ElseIf BC.RES.EL(j) < EX.RightSurface(nR).Y Then
                            BC.AtRestU(j, StageIndex) = BC.AtRestU(j, StageIndex) + LayerStress
                        End If
                    Next j
                    Exit For
                End If
            Next i
        End If
        ' Slab stress is evaluated at both the wall X and the right-surface X for every node, and
        ' added to AtRestT and AtRestU respectively. The report shows only the last node's values,
        ' and only when they are positive.
        If shoMSFsettings = True Then
            Dim VertSt_Slab_L As Double
            Dim VertSt_Slab_R As Double
            For j = 0 To BC.NodeCount()
                VertSt_Slab_L = SummaryTableBuilder.Slab_VerticalStressAtXZ(StageIndex, BC.RES.x, BC.RES.EL(j), MF, UseGroundwaterSeepageFlag, Project.Slabs)
                VertSt_Slab_R = SummaryTableBuilder.Slab_VerticalStressAtXZ(StageIndex, EX.RightSurface(0).X, BC.RES.EL(j), MF, UseGroundwaterSeepageFlag, Project.Slabs)
                BC.AtRestT(j, StageIndex) += VertSt_Slab_L
                BC.AtRestU(j, StageIndex) += VertSt_Slab_R
            Next
            If VertSt_Slab_L > 0.0# Then oReport.Add_SimpleEqual("Slab_VerticalStressAtXZ", "d_Total_Verticat_Stress", Math.Round(VertSt_Slab_L, 2), MF.ProjectInfo.c)
            If VertSt_Slab_R > 0.0# Then oReport.Add_SimpleEqual("Vertical Stress at EL. " & vbTab, "d_Total_Verticat_Stress", Math.Round(VertSt_Slab_R, 2), MF.ProjectInfo.c)
        End If
        '--------------------------------------------------------------------------------------------------Add lining thickness  
        If EX.WaterData.UseLining = True Then
            ' Right lining relief is gated by EX.fn and uses RightSurface(0).Y as the toe. The
            ' same max(water − toe, 0) × FWL.Height × MAN.Gap term is subtracted from nodes at or
            ' below both levels.
            oReport.Add_SimpleText("Add Lining Pressure")
            If EX.fn = True Then
                oReport.Add_SimpleText("Excavation Slab is lined")
                Toe = EX.RightSurface(0).Y
                LayerStress = GroundSurfaceLevel - Toe
                LayerStress = Math.Max(LayerStress, 0.0#)
                LayerStress = LayerStress * FWL.Height * MAN.Gap
                If LayerStress > 0.0# Then
                    For j = 0 To BC.NodeCount()
                        If BC.RES.EL(j) <= GroundSurfaceLevel And BC.RES.EL(j) <= Toe Then
                            BC.AtRestU(j, StageIndex) += -LayerStress
                        End If
                    Next j
                End If
            End If
        End If
        ' ResultsRa is the right total minus WaterPressureP. A block is reported where the
        ' passive-spring soil index differs from nR, or at the last node, when that value is
        ' nonzero. nR then takes the new index.
        j = 0
        SoilIndex = BC.PassiveSpringsA(j).SoilIndex(StageIndex)
        For j = 0 To BC.NodeCount()
            BC.ResultsRa(j, StageIndex) = BC.AtRestU(j, StageIndex) - BC.WaterPressureP(j, StageIndex)

            If BC.PassiveSpringsB(j).SoilIndex(StageIndex) <> nR Or j = BC.NodeCount() Then
                If BC.ResultsRa(j, StageIndex) <> 0.0# Then
                    oReport.Add_SimpleText("Vertical Stress at EL. " & vbTab & Math.Round(BC.RES.EL(j), 2) & " [ " & MF.ProjectInfo.pan)
                    oReport.Add_SimpleEqual(ePar.VerticalStress & GeometryHelpers.ConfigTextFour, phi.Sigma & "v" & "(i)", Math.Round(BC.AtRestU(j, StageIndex), 2), MF.ProjectInfo.c)
                    oReport.Add_SimpleEqual(ePar.VerticalStressIni, phi.Sigma & "v" & phi.TemporaryLetterZ & " - " & phi.Gamma & phi.TemporaryLetterZ & "'.Z", Math.Round(BC.WaterPressureP(j, StageIndex), 2), MF.ProjectInfo.c)
                    oReport.Add_TwoParameterSubtract(GeometryHelpers.ConfigTextFour, ePar.VerticalStressInc, GeometryHelpers.ConfigTextFour, phi.Sigma & "v" & "(i)", ePar.VerticalStress & "(i) - " & ePar.VerticalStressIni, phi.Sigma & "v" & phi.TemporaryLetterZ & " - " & phi.Gamma & phi.TemporaryLetterZ & "'.Z", Math.Round(BC.ResultsRa(j, StageIndex), 2), MF.ProjectInfo.c)
                End If
                nR = BC.PassiveSpringsB(j).SoilIndex(StageIndex)
            End If

        Next j
    End Sub


End Module
