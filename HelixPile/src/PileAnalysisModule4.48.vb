' Builds the per-pile analysis input and the finite-element model setup for design section g of a
' pile footing. The first method walks the piles by position and rescales each pile's axial and
' helix-plate responses from the N22 and T11 series. It blends T22 and T12 by the pile's plan
' angle to produce lateral P-Y factors for two directions, then fills a PileModel with water, soil
' layers, pile properties and loads. Finally it appends the stage-g group forces to each pile's
' results. The second method replaces designSection.FemModel with a new model, sets every stage's
' solver, and adds base and water surfaces for each stage index up to h, reading bounds from
' CountryLookup.Project3D.
Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Builds one lateral/axial pile model per pile for design section g. footing.Piles, MyPiles,
        ''' SoilProperties, MyLoads, MyAppliedLoads and N11 through T22 are all indexed by the same
        ''' pile position, so each must hold at least as many entries as footing.Piles.
        ''' </summary>
        Public Sub PerformFEMAnalysisPilegroupold(ByRef footing As FootingModule.Footing, ByRef g As Integer, ByRef h As Integer, ByVal hasCap As Boolean, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef MyPiles As List(Of FootingModule.FootingPile), ByRef SoilProperties As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef MyLoads As List(Of Loads.LoadGroup), ByRef MyAppliedLoads As List(Of SummaryTableBuilder.LoadCalculator), ByRef N11 As LoadAnalysis.LoadSeries(), ByRef N22 As LoadAnalysis.LoadSeries(), ByRef T11 As LoadAnalysis.LoadSeries(), ByRef T22 As LoadAnalysis.LoadSeries(), ByRef T12 As LoadAnalysis.LoadSeries(), ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef MyFoundationAnkourage As SoilStressUpdater.SettlementCalculator, ByRef MaxgsapFS As Double, ByRef Messages As Boolean, ByRef i As Integer, ByRef MaxIterations As Integer)

            ' Receives one PileModel per pile, added in the same order as footing.Piles.
            Dim MyProgram As New List(Of PileAnalysisModule2.PileModel)


            ' The soil code is reset first, and only then does designSection fill in the user code
            ' and the EQx, EQy and EQz values for section g; resetting afterwards would overwrite
            ' them with defaults.
            Dim MySoilCode As New SoilCodeDefaults.SoilCodeSet
            SoilCodeDefaults.Reset_SoilCode(MySoilCode)

            designSection.Return_TempUserCode(g, designSection.Return_UserCodeIndex, MySoilCode)
            designSection.Return_EQx(g, MySoilCode)
            designSection.Return_EQy(g, MySoilCode)
            designSection.Return_EQz(g, MySoilCode)

            Dim ini As Integer

            ' When the footing has more piles than GetInt(0), each visited pile's IsNotRedundant
            ' is set to the Boolean GetInt(0) <> 0, so every visited pile receives the same flag
            ' value.
            If footing.Piles.Count > BinaryResources.GetInt(0) Then
                For ini = BinaryResources.GetInt(1) To footing.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    footing.Piles(ini).Element.MyPile.IsNotRedundant = BinaryResources.GetInt(0) <> 0
                Next
            End If

            ' mpi indexes footing.Piles, MyPiles, SoilProperties, MyLoads, MyAppliedLoads and all
            ' five series at once, so a shorter list raises an index exception partway through,
            ' after earlier piles have already been processed.
            For mpi As Integer = BinaryResources.GetInt(1) To footing.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)


                ' Runs before LateralAssume is copied further down, so any change it makes to
                ' those settings reaches both directional copies.
                AdjustPYfactorsForLatAnalysis(N11(mpi).Values, SoilProperties(mpi), g, MyPiles(mpi).Element.MyPile.GetLength)

                Dim MyLayer As Integer
                Dim hrn As Double = MyPiles(mpi).Element.MyPile.X
                ' hrn starts as the pile's X but is replaced by the X of the pile's surface
                ' intersection for section g; that point, not the pile's own X, selects the boring
                ' and the water elevation for this pile.
                Dim op As Point = MyPiles(mpi).Element.MyPile.PileSurfaceIntersect(g, designSection)
                hrn = op.X

                Dim s As BoringHelpers.Boring = designSection.BoringAtX(hrn, g, soilLayers)

                ' id selects the CountryLookup.HelicalAnchors entry passed to addPileProperties;
                ' non-helical piles all share the entry at GetInt(1) instead of using their own
                ' Index.
                Dim id As Integer = MyPiles(mpi).Element.MyPile.Index

                If MyPiles(mpi).Element.MyPile.IsHelical = False Then id = BinaryResources.GetInt(1)

                ' Axial springs are set before the adjustments that follow, which rescale the
                ' stress point and plate responses held in MyRes for stage g.
                SetPileAxialPYspringsForOpenSees(g, MyLoads(mpi), designSection, MyPiles(mpi).Element.MyPile, SoilProperties(mpi), MyPiles(mpi).Element.MyRes, BinaryResources.GetInt(0) <> 0)

                ' With a valid N22 series, the stage-g value becomes a divisor in the second
                ' factor (GetDouble(9) / value); otherwise it is passed straight in as the first
                ' factor. Because this is Double division, a zero value gives an infinite factor
                ' rather than an exception.
                If N22(mpi).IsValid = True Then
                    AdjustStressPointAxialPY(MyPiles(mpi).Element.MyRes.StressPoints(g), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) / N22(mpi).Values(g), BinaryResources.GetInt(1))
                Else
                    AdjustStressPointAxialPY(MyPiles(mpi).Element.MyRes.StressPoints(g), N22(mpi).Values(g), BinaryResources.GetDouble(9), BinaryResources.GetInt(1))
                End If

                ' Each helix plate has both its compression and tension P-Y responses rescaled
                ' from T11, using the same valid/invalid rule as the axial stress point; the loop
                ' runs to the upper bound of dimension GetInt(1) of MyPlates.
                If MyPiles(mpi).Element.MyRes.MyPlates IsNot Nothing Then

                    Dim l As Integer
                    For l = BinaryResources.GetInt(1) To MyPiles(mpi).Element.MyRes.MyPlates.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)

                        If T11(mpi).IsValid = True Then
                            AdjustPYresponseByFactors(MyPiles(mpi).Element.MyRes.MyPlates(l).MyPY(g), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) / T11(mpi).Values(g), BinaryResources.GetInt(1))
                            AdjustPYresponseByFactors(MyPiles(mpi).Element.MyRes.MyPlates(l).MyPYtension(g), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) / T11(mpi).Values(g), BinaryResources.GetInt(1))
                        Else
                            AdjustPYresponseByFactors(MyPiles(mpi).Element.MyRes.MyPlates(l).MyPY(g), T11(mpi).Values(g), BinaryResources.GetDouble(9), BinaryResources.GetInt(1))
                            AdjustPYresponseByFactors(MyPiles(mpi).Element.MyRes.MyPlates(l).MyPYtension(g), T11(mpi).Values(g), BinaryResources.GetDouble(9), BinaryResources.GetInt(1))
                        End If
                    Next
                End If

                ' The tip plate is rescaled the same way, but only its MyPY response.
                If T11(mpi).IsValid = True Then
                    AdjustPYresponseByFactors(MyPiles(mpi).Element.MyRes.MyTipPlate.MyPY(g), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) / T11(mpi).Values(g), BinaryResources.GetInt(1))
                Else
                    AdjustPYresponseByFactors(MyPiles(mpi).Element.MyRes.MyTipPlate.MyPY(g), T11(mpi).Values(g), BinaryResources.GetDouble(9), BinaryResources.GetInt(1))
                End If

                ' Two fresh assumption objects are filled through LateralAssume.Copy and then
                ' adjusted separately for the two lateral directions.
                Dim TimorProgram As New PileAnalysisModule2.PileModel
                Dim Timor_lProgram As New MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions
                Dim Timor_LLL As New MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions

                SoilProperties(mpi).LateralAssume.Copy(Timor_lProgram)
                SoilProperties(mpi).LateralAssume.Copy(Timor_LLL)

                ' A plan angle different from GetDouble(8) triggers blending of T22 and T12 into
                ' rotated series; otherwise T22 feeds the first direction and T12 the second,
                ' unchanged.
                If MyPiles(mpi).Element.AnglePlan <> BinaryResources.GetDouble(8) Then

                    Dim N22_rot As New List(Of Double)
                    Dim N11_bak As New List(Of Double)


                    ' The absolute angle is used, so positive and negative rotations of equal size
                    ' give the same blend.
                    Dim alpha_u As Double = Math.Abs(MyPiles(mpi).Element.AnglePlan)

                    ' Each band turns the angle into gamma_s, a fraction of GetDouble(198), and
                    ' blends linearly: N22_rot = T22 + gamma_s·(T12 − T22), with N11_bak the
                    ' mirror image. Example: gamma_s = 0.5, T22 = 10 and T12 = 20 give 15 for
                    ' both; at gamma_s = 0 the result matches the unrotated branch. Successive
                    ' bands swap which series is the base.
                    If alpha_u <= BinaryResources.GetDouble(198) Then

                        Dim gamma_s As Double = alpha_u / BinaryResources.GetDouble(198)

                        Dim valueIndex As Integer
                        For valueIndex = BinaryResources.GetInt(1) To T22(mpi).Values.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            N22_rot.Add(T22(mpi).Values(valueIndex) + gamma_s * (T12(mpi).Values(valueIndex) - T22(mpi).Values(valueIndex)))
                            N11_bak.Add(T12(mpi).Values(valueIndex) + gamma_s * (T22(mpi).Values(valueIndex) - T12(mpi).Values(valueIndex)))
                        Next

                    ElseIf alpha_u <= BinaryResources.GetDouble(90) Then

                        ' gamma_s restarts from zero at this band's lower edge, with T12 now the
                        ' starting value for N22_rot.
                        Dim gamma_s As Double = (alpha_u - BinaryResources.GetDouble(198)) / BinaryResources.GetDouble(198)

                        For valueIndex As Integer = BinaryResources.GetInt(1) To T22(mpi).Values.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            N22_rot.Add(T12(mpi).Values(valueIndex) + gamma_s * (T22(mpi).Values(valueIndex) - T12(mpi).Values(valueIndex)))
                            N11_bak.Add(T22(mpi).Values(valueIndex) + gamma_s * (T12(mpi).Values(valueIndex) - T22(mpi).Values(valueIndex)))
                        Next

                    ElseIf alpha_u <= BinaryResources.GetDouble(721) Then

                        ' This band measures gamma_s from GetDouble(90) and returns to T22 as the
                        ' base for N22_rot.
                        Dim gamma_s As Double = (alpha_u - BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(198)

                        For valueIndex As Integer = BinaryResources.GetInt(1) To T22(mpi).Values.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            N22_rot.Add(T22(mpi).Values(valueIndex) + gamma_s * (T12(mpi).Values(valueIndex) - T22(mpi).Values(valueIndex)))
                            N11_bak.Add(T12(mpi).Values(valueIndex) + gamma_s * (T22(mpi).Values(valueIndex) - T12(mpi).Values(valueIndex)))
                        Next
                    ElseIf alpha_u <= BinaryResources.GetDouble(719) Then

                        ' gamma_s is offset by GetDouble(721), the previous band's upper bound,
                        ' with T12 again the base.
                        Dim gamma_s As Double = (alpha_u - BinaryResources.GetDouble(721)) / BinaryResources.GetDouble(198)

                        For valueIndex As Integer = BinaryResources.GetInt(1) To T22(mpi).Values.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            N22_rot.Add(T12(mpi).Values(valueIndex) + gamma_s * (T22(mpi).Values(valueIndex) - T12(mpi).Values(valueIndex)))
                            N11_bak.Add(T22(mpi).Values(valueIndex) + gamma_s * (T12(mpi).Values(valueIndex) - T22(mpi).Values(valueIndex)))
                        Next

                    End If
                    ' If alpha_u exceeds every band bound, no branch runs and both rotated lists
                    ' are passed on empty.
                    AdjustPYfactorsForLatAnalysisXY(N22_rot, Timor_lProgram, g, MyPiles(mpi).Element.MyPile.GetLength)
                    AdjustPYfactorsForLatAnalysisXY(N11_bak, Timor_LLL, g, MyPiles(mpi).Element.MyPile.GetLength)

                    TimorProgram.inputGeneral(Timor_lProgram, Timor_LLL, BinaryResources.GetInt(1))


                Else

                    AdjustPYfactorsForLatAnalysisXY(T22(mpi).Values, Timor_lProgram, g, MyPiles(mpi).Element.MyPile.GetLength)
                    AdjustPYfactorsForLatAnalysisXY(T12(mpi).Values, Timor_LLL, g, MyPiles(mpi).Element.MyPile.GetLength)

                    TimorProgram.inputGeneral(Timor_lProgram, Timor_LLL, BinaryResources.GetInt(1))

                End If

                Dim lamba_table As Integer
                Dim watertable_multiplier As Double
                ' Water elevation is evaluated at hrn, the surface-intersection X, and is passed
                ' together with the section's water height and project info.
                watertable_multiplier = FlowBoundaryHelpers.Water_EL(g, hrn, designSection, lamba_table)
                TimorProgram.addWaterTable(watertable_multiplier, designSection.Water.Height, designSection.ProjectInfo)

                ' Layers are read from index GetInt(0) through Nlayers. Each spans from its own
                ' elevation EL(MyLayer) to the next layer's, and the last layer, which has no next
                ' entry, ends at GetFloat(62). Soil data comes from soilLayers through the layer's
                ' SoilTypeIndex.
                For MyLayer = BinaryResources.GetInt(0) To s.Nlayers Step BinaryResources.GetInt(0)
                    Dim tL As Single = s.EL(MyLayer)
                    Dim tU As Single
                    If MyLayer = s.Nlayers Then
                        tU = BinaryResources.GetFloat(62)
                    Else
                        tU = s.EL(MyLayer + BinaryResources.GetInt(0))
                    End If
                    TimorProgram.addSoilLayer(soilLayers(s.Layers(MyLayer).SoilTypeIndex), tL, tU)
                Next

                ' The correction uses the boring elevation at index GetInt(0) and is skipped only
                ' when the pile's settings ask to ignore it.
                If SoilProperties(mpi).LateralAssume.IgnoreGeorgiadisCorrect = False Then
                    TimorProgram.ImplementGeorgiadisCorrection(s.EL(BinaryResources.GetInt(0)))
                End If

                ' The anchor data chosen by id is combined with the pile and its MyRes; point and
                ' dynamic loads both come from MyLoads(mpi) for stage g.
                TimorProgram.addPileProperties(CountryLookup.HelicalAnchors(id), MyPiles(mpi).Element.MyPile, MyPiles(mpi).Element.MyRes)
                TimorProgram.addPointLoads(MyLoads(mpi), g)
                TimorProgram.addPointDynamicLoads(MyLoads(mpi), g)
                ' Prestress is read from footing.Piles while the other properties come from MyPiles,
                ' so both lists must describe the same pile at each index.
                TimorProgram.addPrestress(footing.Piles(mpi).Element.MyPile.IsPrestressed(g), footing.Piles(mpi).Element.MyPile.Prestress(g), footing.Piles(mpi).Element.MyPile.Lfree)
                ' Trapezoid loads come from MyAppliedLoads(mpi), indexed like the other per-pile
                ' lists.
                TimorProgram.addTrapezoidLoads(MyAppliedLoads(mpi), g)
                ' CenterX and DeckHeight both take the pile's X, BaselineValue and Thickness both
                ' take its Y, and DepthY takes its Z.
                TimorProgram.CenterX = MyPiles(mpi).Element.MyPile.X
                TimorProgram.BaselineValue = MyPiles(mpi).Element.MyPile.Y
                TimorProgram.DepthY = MyPiles(mpi).Element.MyPile.Z
                TimorProgram.DeckHeight = MyPiles(mpi).Element.MyPile.X
                TimorProgram.Thickness = MyPiles(mpi).Element.MyPile.Y
                ' FinalDepth is Z minus Lf of the last Li entry (index Count − GetInt(0)); an
                ' empty Li raises an index exception here.
                TimorProgram.FinalDepth = MyPiles(mpi).Element.MyPile.Z - MyPiles(mpi).Element.MyPile.Li(MyPiles(mpi).Element.MyPile.Li.Count - BinaryResources.GetInt(0)).Lf
                MyProgram.Add(TimorProgram)
            Next

            ' Appends the stage-g values of T22, T12, N22 and T11 to each pile's Px, Py, Pz and
            ' Pz_Bearing group results. Because these are appends, every call adds one more entry
            ' per pile rather than replacing one.
            For id As Integer = BinaryResources.GetInt(1) To footing.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                footing.Piles(id).Element.MyRes.Px_Group.Values.Add(T22(id).Values(g))
                footing.Piles(id).Element.MyRes.Py_Group.Values.Add(T12(id).Values(g))
                footing.Piles(id).Element.MyRes.Pz_Group.Values.Add(N22(id).Values(g))
                footing.Piles(id).Element.MyRes.Pz_Bearing_Group.Values.Add(T11(id).Values(g))

            Next

            Dim xHelixJoint As New List(Of Single)
            Dim yHelixJoint As New List(Of Single)

            For q As Integer = BinaryResources.GetInt(1) To footing.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                xHelixJoint.Add(footing.Piles(q).Element.X)
                yHelixJoint.Add(footing.Piles(q).Element.Y)
            Next

            ' Only when LoadType equals GetInt(0) does every load group of the footing recalculate
            ' all stages, with -1 passed in place of a stage index.
            If footing.LoadType = BinaryResources.GetInt(0) Then
                For Each LLT As Loads.LoadGroup In footing.MyLoads
                    LLT.CalculateAllLoadsAllStages(designSection, -1)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Creates a new FE model for design section g with h stages. Any model already on designSection
        ''' is replaced.
        ''' </summary>
        Public Sub PerformFEMAnalysisPilegroup(ByRef footing As FootingModule.Footing, ByRef g As Integer, ByRef h As Integer, ByRef z_stage As Integer, ByVal hasCap As Boolean, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef MyPiles As List(Of FootingModule.FootingPile), ByRef MyLoads As List(Of Loads.LoadGroup), ByRef MyAppliedLoads As List(Of SummaryTableBuilder.LoadCalculator), ByRef N11 As LoadAnalysis.LoadSeries(), ByRef N22 As LoadAnalysis.LoadSeries(), ByRef T11 As LoadAnalysis.LoadSeries(), ByRef T22 As LoadAnalysis.LoadSeries(), ByRef T12 As LoadAnalysis.LoadSeries(), ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef MyFoundationAnkourage As SoilStressUpdater.SettlementCalculator, ByRef MaxgsapFS As Double, ByRef Messages As Boolean, ByRef i As Integer, ByRef MaxIterations As Integer)

            ' Base value for the new model is the groundwater height of the design section and
            ' wall selected by GetInt(1) in the global project, times GeneralInfo.v; it is read
            ' from CountryLookup.Project3D, not from the designSection argument.
            Dim mini_be As Double = CountryLookup.Project3D.DesignSections(BinaryResources.GetInt(1)).Walls(BinaryResources.GetInt(1)).GroundWater.Height * CountryLookup.Project3D.GeneralInfo.v
            ' Assigning a new model discards whatever FemModel designSection held, including its
            ' surfaces; g is then recorded as the model's section index.
            designSection.FemModel = New FeModelImporter(mini_be, h)
            designSection.FemModel.DSindex = g
            designSection.FemModel.Project = CountryLookup.Project3D

            ' Every stage in the new model gets the Krylov algorithm and the sub-step relative
            ' tolerance GetDouble(134).
            For stageid As Integer = BinaryResources.GetInt(1) To designSection.FemModel.StageProperties.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                designSection.FemModel.StageProperties(stageid).Algorithm = designSection.FemModel.StageProperties(stageid).Algorithm_Krylov
                designSection.FemModel.StageProperties(stageid).FE_SubStepRelativeTolerance = BinaryResources.GetDouble(134)
            Next


            ' The upper bound is h + GetInt(0) − 1, so the array holds h + GetInt(0) entries.
            designSection.FemModel.Displacements = New Double(h + BinaryResources.GetInt(0) - 1) {}
            designSection.FemModel.addBoxDimensions(CountryLookup.Project3D.ModelProperties.Xmin, CountryLookup.Project3D.ModelProperties.Ymin, CountryLookup.Project3D.ModelProperties.Zmin, CountryLookup.Project3D.ModelProperties.Xmax, CountryLookup.Project3D.ModelProperties.Ymax)


            ' Adds one base surface per stage xl up to h, spanning the model's full X and Y extent
            ' from Zmin to elevation EL(GetInt(1)) of the boring found at X = (Xmin + Xmax) /
            ' GetDouble(11) for that stage.
            For xl As Integer = BinaryResources.GetInt(1) To h Step BinaryResources.GetInt(0)
                Dim s_base_surface As New HelixPile.FEsurface3D
                Dim surfEL As BoringHelpers.Boring = designSection.BoringAtX((CountryLookup.Project3D.ModelProperties.Xmin + CountryLookup.Project3D.ModelProperties.Xmax) / BinaryResources.GetDouble(11), xl, soilLayers)


                s_base_surface.addHorizontalBaseSurface(CountryLookup.Project3D.ModelProperties.Xmin, CountryLookup.Project3D.ModelProperties.Xmax, CountryLookup.Project3D.ModelProperties.Ymin, CountryLookup.Project3D.ModelProperties.Ymax, CountryLookup.Project3D.ModelProperties.Zmin, surfEL.EL(BinaryResources.GetInt(1)))
                designSection.FemModel.Surfaces.Add(s_base_surface)
            Next

            ' The transient flag is set from GetInt(1) <> 0, after all base surfaces are added.
            designSection.FemModel._isTransient = BinaryResources.GetInt(1) <> 0

            ' Water surfaces follow the same per-stage pattern at the same X, with the elevation
            ' that Water_EL returns for stage xl as each surface's level.
            For xl As Integer = BinaryResources.GetInt(1) To h Step BinaryResources.GetInt(0)
                Dim s_base_surface As New HelixPile.FEsurface3D
                Dim WL_ As Integer
                Dim WaterEL As Double = FlowBoundaryHelpers.Water_EL(xl, (CountryLookup.Project3D.ModelProperties.Xmin + CountryLookup.Project3D.ModelProperties.Xmax) / BinaryResources.GetDouble(11), designSection, WL_)
                s_base_surface.addHorizontalBaseSurface(CountryLookup.Project3D.ModelProperties.Xmin, CountryLookup.Project3D.ModelProperties.Xmax, CountryLookup.Project3D.ModelProperties.Ymin, CountryLookup.Project3D.ModelProperties.Ymax, CountryLookup.Project3D.ModelProperties.Zmin, WaterEL)
                designSection.FemModel.WaterSurfaces.Add(s_base_surface)
            Next

        End Sub


    End Class
End Module
