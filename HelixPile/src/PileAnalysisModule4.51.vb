Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Combines pairwise footing-pile factors into one group factor for the target pile. R
        ''' starts at 1.0, and each other pile takes away (1 - xr), so a pair with no overlap (xr =
        ''' 1.0) changes nothing. For example, three piles with target index 0 and pairwise factors
        ''' 0.9 and 0.8 give 1 - 0.1 - 0.2 = 0.7. TargetPileIndex only decides which list entry to
        ''' skip, so it should point at TargetPile's own position in Piles.
        ''' </summary>
        Public Function CalculateAxialInteractionEffectBetweenPileAndPileListBearing(ByRef TargetPile As FootingModule.FootingPile,
                                                                                ByRef Piles As List(Of FootingModule.FootingPile),
                                                                                ByRef TargetPileIndex As Integer,
                                                                                ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                                                ByRef oP As CountryLookup.ProjectModel) As Double
            Dim R As Double = 1.0
            ' An empty or one-pile list has no neighbours, so 1.0 is returned without any pairwise
            ' calls.
            If Piles.Count <= 1 Then
                Return R 'the single pile factor.... only a single pile is supplied
            Else
                For k = 0 To Piles.Count - 1
                    If k <> TargetPileIndex Then
                        ' Each neighbour is passed first and the target second. The pairwise
                        ' routine scales its result by the second pile's area, so the order
                        ' matters.
                        Dim xr = CalculateAxialInteractionEffectBetweenTwoPiles_PileBearing(Piles(k), TargetPile, projectInfo, oP)
                        R += -(1 - xr)
                    End If
                Next
                ' Strong overlaps can push the sum below zero, which is why the result is floored
                ' at 0.1. For example, two neighbours at 0.4 each give 1 - 0.6 - 0.6 = -0.2, which
                ' becomes 0.1. A fully covered pair gives -Infinity, which also ends at 0.1.
                R = Math.Max(R, 0.1)
                Return R
            End If
        End Function

        ''' <summary>
        ''' Gives the axial group factor for one pile at one construction stage, using the pile's
        ''' nominal diameter and plan coordinates.
        ''' </summary>
        Public Function GenerateAxialInteractionFactorForFootingPilesAtStage(ByRef ActiveFooting As FootingModule.Footing, ByRef stage As Integer, ByRef PileIndex As Integer,
                                                                             ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                                             ByRef oP As CountryLookup.ProjectModel) As Double
            ' Stages past the end of the IsActive array reuse its last entry. For example, bounds
            ' 0..3 with stage 7 read index 3.
            Dim StageIndex As Integer = Math.Min(ActiveFooting.IsActive.GetUpperBound(0), stage)
            ' The activity flag is read from the footing, not from the pile. An inactive footing
            ' gets 1.0, meaning no group reduction.
            If ActiveFooting.IsActive(StageIndex) = False Then
                'the current pile is Inactive at current stage.
                Return 1.0
            Else
                ' The pile at PileIndex is both the target and the entry skipped in the list,
                ' which keeps it from being compared with itself.
                Return CalculateAxialInteractionEffectBetweenPileAndPileList(ActiveFooting.Piles(PileIndex).Element.MyPile, ActiveFooting.Piles, PileIndex, projectInfo, oP)
            End If

        End Function


        ''' <summary>
        ''' Works like the stage method above, but routes to the elastic Poulos computation, which
        ''' also needs the design section and soil layers to build the soil profile.
        ''' </summary>
        Public Function GenerateAxialInteractionFactorForFootingPilesAtStagePoulos(
            ByRef ActiveFooting As FootingModule.Footing,
            ByRef stage As Integer,
            ByRef PileIndex As Integer,
            ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
            ByRef designSection As SummaryTableBuilder.DesignSection,
            ByRef Layers As List(Of EarthPressure.SoilLayer2),
            ByRef oP As CountryLookup.ProjectModel) As Double
            Dim StageIndex As Integer = Math.Min(ActiveFooting.IsActive.GetUpperBound(0), stage)
            If ActiveFooting.IsActive(StageIndex) = False Then
                'the current pile is Inactive at current stage.
                Return 1.0
            Else
                ' The clamped StageIndex is used only for the activity check. The raw stage is
                ' passed on, and there it selects the ground-surface intersection and the boring.
                Return CalculateAxialInteractionEffectBetweenPileAndPileListPOULOS(stage, ActiveFooting.Piles(PileIndex).Element.MyPile, ActiveFooting.Piles, PileIndex, projectInfo, designSection, Layers, oP)
            End If

        End Function


        ''' <summary>
        ''' Builds one axial factor per pile, in the same order as FootingPiles, with each pile
        ''' taking its turn as target against all the others. An empty list gives an empty result.
        ''' The work grows with the square of the pile count, because every pile is paired with
        ''' every other pile.
        ''' </summary>
        Public Function GenerateAxialInteractionFactorsForFootingPiles(ByRef FootingPiles As List(Of FootingModule.FootingPile),
                                                                       ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                                       ByRef oP As CountryLookup.ProjectModel) As List(Of Double)
            Dim R As New List(Of Double)

            For i = 0 To FootingPiles.Count - 1
                R.Add(CalculateAxialInteractionEffectBetweenPileAndPileList(FootingPiles(i).Element.MyPile, FootingPiles, i, projectInfo, oP))
            Next

            Return R
        End Function

        ''' <summary>
        ''' Follows the same subtract-and-floor scheme as the bearing variant at the top. Here the
        ''' pairs are compared as Helical_Pile objects, using diameter index 0 and the unshifted X/Y
        ''' positions.
        ''' </summary>
        Public Function CalculateAxialInteractionEffectBetweenPileAndPileList(ByRef TargetPile As MOD_Helical.Helical_Pile, ByRef Piles As List(Of FootingModule.FootingPile), ByRef TargetPileIndex As Integer,
                                                                              ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                                              ByRef oP As CountryLookup.ProjectModel) As Double
            Dim R As Double = 1.0
            If Piles.Count <= 1 Then
                Return R 'the single pile factor.... only a single pile is supplied
            Else
                For k = 0 To Piles.Count - 1
                    If k <> TargetPileIndex Then
                        ' Neighbour first and target second, so each pair's factor is measured
                        ' against the target's circle.
                        Dim xr = CalculateAxialInteractionEffectBetweenTwoPiles(Piles(k).Element.MyPile, TargetPile, projectInfo, oP)
                        R += -(1 - xr)

                    End If
                Next
                R = Math.Max(R, 0.1)
                Return R
            End If
        End Function

        ''' <summary>
        ''' Builds an elastic group factor for RefPile. It adds one interaction value per neighbour
        ''' and then converts the total to 1 / (1 + sum). For example, neighbour values of 0.1 and
        ''' 0.05 give 1 / 1.15 ≈ 0.870. A total of 0.3 gives 1 / 1.3 ≈ 0.769, which is then raised
        ''' to the 0.85 floor.
        ''' </summary>
        Public Function CalculateAxialInteractionEffectBetweenPileAndPileListPOULOS(
            ByRef Stage As Integer,
            ByRef RefPile As MOD_Helical.Helical_Pile,
            ByRef Piles As List(Of FootingModule.FootingPile),
            ByRef TargetPileIndex As Integer,
            ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
            ByRef designSection As SummaryTableBuilder.DesignSection,
            ByRef Layers As List(Of EarthPressure.SoilLayer2),
            ByRef oP As CountryLookup.ProjectModel) As Double
            Dim R As Double = 1.0
            If Piles.Count <= 1 Then
                Return R 'the single pile factor.... only a single pile is supplied
            Else
                Dim op_ As New HelixPile.poulosDavis
                Dim SurfacePoint As Point
                Dim L_i, Kv, dj, Lj, s, sfig, sk, Esoil, SPower, i_CUR As Double
                Dim E_piles As Double = 0.0
                ' R now collects a sum of interaction values, not a factor, so it must start from
                ' zero rather than 1.0.
                R = 0.0
                For k = 0 To Piles.Count - 1
                    If k <> TargetPileIndex Then
                        ' s is the neighbour's slenderness: its free plus fixed length over its
                        ' diameter at index 0. For example, a 6 m pile of 0.3 m diameter gives s =
                        ' 20.
                        L_i = Piles(k).Element.MyPile.Lfree + Piles(k).Element.MyPile.Lfix
                        s = L_i / Piles(k).Element.MyPile.GetDiameterBasic(0, projectInfo)
                        Dim r_i = Math.Sqrt((RefPile.X - Piles(k).Element.MyPile.X) ^ 2 + (RefPile.Y - Piles(k).Element.MyPile.Y) ^ 2)
                        ' sfig is the plan spacing between RefPile and the neighbour, in neighbour
                        ' diameters. For example, 0.9 m apart with a 0.3 m diameter gives 3.
                        sfig = r_i / Piles(k).Element.MyPile.GetDiameterBasic(0, projectInfo)
                        ' Lj is at least RefPile's total length. Because it is later divided by
                        ' that length, the ratio passed on is never below 1.
                        Lj = Math.Max(RefPile.Z - projectInfo.Bottom, RefPile.Lfix + RefPile.Lfree)

                        dj = RefPile.X
                        SurfacePoint = RefPile.PileSurfaceIntersect(Stage, designSection)
                        ' The first assignment of dj is overwritten. The boring is chosen at the X
                        ' where RefPile meets the ground surface for this stage.
                        dj = SurfacePoint.X

                        Dim myboring As BoringHelpers.Boring = designSection.BoringAtX(dj, Stage, Layers)
                        ' Runs over indices 0 through Nlayers inclusive. The last index has no
                        ' lower interface, so -99999 stands in as an open bottom.
                        For i = 0 To myboring.Nlayers
                            Kv = 0.0
                            Dim lenT = RefPile.Lfree + RefPile.Lfix
                            Dim xleft, xright As Single
                            If i = myboring.Nlayers Then
                                xright = myboring.EL(i)
                                xleft = -99999.0F
                            Else
                                xright = myboring.EL(i)
                                xleft = myboring.EL(i + 1)
                            End If

                            ' Kv is the share of the pile span [Z - lenT, Z] that lies inside the
                            ' layer [xleft, xright]. For example, with Z = 0 and lenT = 10, a
                            ' layer from -2 down to -6 gives 0.4. A layer from -8 down to -12 is
                            ' clipped at the tip and gives (-8 + 10) / 10 = 0.2.
                            If xright <= RefPile.Z And xleft >= RefPile.Z - lenT Then
                                Kv = (xright - xleft) / lenT
                            ElseIf xright <= RefPile.Z And xleft < RefPile.Z - lenT Then
                                Kv = (xright - (RefPile.Z - lenT)) / lenT
                            ElseIf xright > RefPile.Z And xleft >= RefPile.Z - lenT Then
                                Kv = (RefPile.Z - xleft) / lenT
                            End If
                            ' Weighting by Kv turns sk and Esoil into length-averaged Poisson
                            ' ratio and elastic modulus along the pile.
                            sk += Kv * Layers(myboring.Layers(i).SoilTypeIndex).PoissonRatio
                            Esoil += Kv * Layers(myboring.Layers(i).SoilTypeIndex).ElasticModulus
                            ' SPower keeps the modulus of the layer that contains the tip
                            ' elevation Z - lenT. It is later compared with the averaged modulus.
                            If xright >= RefPile.Z - lenT And xleft < RefPile.Z - lenT Then
                                SPower = Layers(myboring.Layers(i).SoilTypeIndex).ElasticModulus
                            End If
                        Next

                        ' For the three listed unit systems, i_CUR is 1/Span². Any other system
                        ' uses Width instead.
                        If oP.GeneralInfo.UnitSystem = General_Geometry_Soil_TBM_Parameters.KN_M Or oP.GeneralInfo.UnitSystem = General_Geometry_Soil_TBM_Parameters.N_MM Or oP.GeneralInfo.UnitSystem = General_Geometry_Soil_TBM_Parameters.KN_CM Then
                            i_CUR = 1.0 / (oP.GeneralInfo.Span ^ 2) 'One over (Ediometrikos metro * Power of Soil *)
                        Else
                            i_CUR = oP.GeneralInfo.Width
                        End If

                        ' E_piles is a pile-to-soil stiffness ratio. Helical piles use the shared
                        ' steel modulus. Other piles take their modulus from how the first
                        ' segment's section is interpreted.
                        If RefPile.IsHelical Then
                            E_piles = i_CUR * CountryLookup.Steel(0).E / Esoil
                        Else
                            ' A section interpretation outside the three cases leaves E_piles at
                            ' its previous value.
                            Select Case oP.NonHelicalSections(RefPile.Li(0).NonHelicalIndex).policyUniteSectionInterpretedAs
                                Case enumSectionInterpreter.Steel
                                    E_piles = i_CUR * oP.Steel(0).E / Esoil
                                Case enumSectionInterpreter.Concrete
                                    E_piles = i_CUR * oP.Concrete(0).E / Esoil
                                Case enumSectionInterpreter.BeamULS
                                    E_piles = i_CUR * oP.StructuralMaterials(0).E / Esoil
                            End Select
                        End If

                        ' Arguments, in order: slenderness, spacing ratio, stiffness ratio, length
                        ' ratio, averaged Poisson ratio, and the tip-to-average modulus ratio. The
                        ' denominator of that last ratio is kept at 1.0 or more.
                        R += op_.getInteraction(s, sfig, E_piles, Lj / (RefPile.Lfix + RefPile.Lfree), sk, SPower / Math.Max(1.0, Esoil))
                    End If
                Next
                ' Adding 1.0 and then inverting gives a factor that is 1.0 when the summed
                ' interaction is zero and falls as the sum grows.
                R += 1.0
                R = 1.0 / R 'total interaction factor.
                R = Math.Max(R, 0.85)

                Return R
            End If
        End Function

        ''' <summary>
        ''' Compares two piles as plan circles whose sizes are their index-0 diameters times 4. The
        ''' factor is 2748·ln(uncovered fraction) + 1, where the uncovered fraction is the part of
        ''' PileThat's circle not shared with PileThis. A tiny overlap already lowers the factor a
        ''' lot: a fraction of 0.9999 gives about 1 - 0.275 = 0.725.
        ''' </summary>
        Public Function CalculateAxialInteractionEffectBetweenTwoPiles(ByRef PileThis As MOD_Helical.Helical_Pile, ByRef PileThat As MOD_Helical.Helical_Pile, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                                       ByRef oP As CountryLookup.ProjectModel) As Double
            Dim Ai, An, x, du, dn As Double
            Ai = PileThis.GetDiameterBasic(0, projectInfo) * 4.0
            An = PileThat.GetDiameterBasic(0, projectInfo) * 4.0
            x = GeometryHelpers.Area_InteresectionCircles(Ai, An, PileThis.X, PileThis.Y, PileThat.X, PileThat.Y)

            ' Circles that do not touch return 1.0, which leaves the group sum unchanged.
            If x = 0.0 Then
                Return 1.0
            End If

            ' du treats An as a diameter, π/4·An², so dn is measured against PileThat's circle
            ' only.
            du = Math.PI / 4 * An ^ 2

            dn = (du - x) / du
            ' dn lies between 0 and 1, so the log is zero or negative and the result is at most 1.
            ' Full coverage (dn = 0) gives -Infinity, which the caller's floor turns into 0.1.
            Return 2748 * Math.Log(dn) + 1
        End Function

        ''' <summary>
        ''' Bearing version of the pairwise factor, taken from FootingPile wrappers. Non-helical
        ''' piles use their last segment's diameter, or BelledDiam when belled, and that value is
        ''' not multiplied by 4. Helical piles start from index 0. Each pile's plan point is shifted
        ''' along its inclination before the overlap is measured.
        ''' </summary>
        Public Function CalculateAxialInteractionEffectBetweenTwoPiles_PileBearing(ByRef PileThis As FootingModule.FootingPile, ByRef PileThat As FootingModule.FootingPile, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                                                   ByRef oP As CountryLookup.ProjectModel) As Double
            Dim i_ As Integer = 0 'set it at first layer always due to performance penalty...
            If PileThis.Element.IsHelical = False Then i_ = PileThis.Element.MyPile.Li.Count - 1
            Dim Ai = PileThis.Element.MyPile.GetDiameterBasic(i_, projectInfo) * 4.0
            If Not PileThis.Element.IsHelical Then
                If PileThis.Element.MyPile.UseBelledCaisson Then
                    Ai = PileThis.Element.MyPile.BelledDiam
                End If
            End If
            If PileThat.Element.IsHelical = False Then i_ = PileThat.Element.MyPile.Li.Count - 1
            Dim An = PileThat.Element.MyPile.GetDiameterBasic(i_, projectInfo) * 4.0
            If Not PileThat.Element.IsHelical Then
                If PileThat.Element.MyPile.UseBelledCaisson Then
                    An = PileThat.Element.MyPile.BelledDiam
                End If
            End If
            Dim xa = PileThis.Element.MyPile.X
            Dim ya = PileThis.Element.MyPile.Y
            ' For any Angle other than 198.0, the point moves horizontally by -length·cos(Angle)
            ' in the AnglePlan direction. For example, length 10, Angle 60° and AnglePlan 0 move X
            ' by -5.
            If PileThis.Element.MyPile.Angle <> 198.0 Then 'check for pile angle in 3d view
                Dim ll = -(PileThis.Element.MyPile.GetLength()) * Math.Cos(GeometryHelpers.ToRadians(PileThis.Element.MyPile.Angle))
                xa += ll * Math.Cos(GeometryHelpers.ToRadians(PileThis.Element.MyPile.AnglePlan))
                ya += ll * Math.Sin(GeometryHelpers.ToRadians(PileThis.Element.MyPile.AnglePlan))
            End If

            Dim yb As Double
            Dim xb = PileThat.Element.MyPile.X
            yb = PileThat.Element.MyPile.Y
            If PileThat.Element.MyPile.Angle <> 198.0 Then 'check for pile angle in 3d view
                Dim ll = -(PileThat.Element.MyPile.GetLength()) * Math.Cos(GeometryHelpers.ToRadians(PileThat.Element.MyPile.Angle))
                xb += ll * Math.Cos(GeometryHelpers.ToRadians(PileThat.Element.MyPile.AnglePlan))
                yb += ll * Math.Sin(GeometryHelpers.ToRadians(PileThat.Element.MyPile.AnglePlan))
            End If

            ' The overlap, the no-contact return of 1.0 and the log formula below all match the
            ' Helical_Pile pairwise routine, but here they use the shifted positions.
            Dim x = GeometryHelpers.Area_InteresectionCircles(Ai, An, xa, ya, xb, yb)

            If x = 0.0 Then
                Return 1.0
            End If

            Dim An_ = Math.PI / 4 * An ^ 2

            Dim Ratio = (An_ - x) / An_
            Return 2748 * Math.Log(Ratio) + 1
        End Function

        ''' <summary>
        ''' Returns countXI + 1 factors, because the loop bound is inclusive. For the two computed
        ''' modes, i is the stage and ActiveBId is the pile. For User_defined_py_pz, i indexes Piles
        ''' directly. Any other mode adds 1.0.
        ''' </summary>
        Public Function GenerateBearingInteractionListForFootingPilesAllStages(
            ByRef ActiveFooting As FootingModule.Footing,
            ByRef countXI As Integer,
            ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
            ByRef ActiveBId As Integer,
            ByRef designSection As SummaryTableBuilder.DesignSection,
            ByRef Layers As List(Of EarthPressure.SoilLayer2),
            ByRef oP As CountryLookup.ProjectModel) As List(Of Double)
            Dim R As New List(Of Double)

            For i = 0 To countXI
                Dim Interaction As Double = 1.0
                Select Case ActiveFooting.VerticalGroupMode
                    Case MOD_PileSettlementAnalysis.FootingGroupMode.Group_using_Z
                        Interaction = GenerateAxialInteractionFactorForFootingPilesAtStageBearing(ActiveFooting, i, ActiveBId, projectInfo, oP)
                    Case MOD_PileSettlementAnalysis.FootingGroupMode.User_defined_py_pz
                        ' Here the loop counter selects a pile, so the footing needs at least
                        ' countXI + 1 piles.
                        Interaction = ActiveFooting.Piles(i).PyGroup.ThirdFactor
                    Case MOD_PileSettlementAnalysis.FootingGroupMode.Poulos_elastic_theory
                        Interaction = GenerateAxialInteractionFactorForFootingPilesAtStagePoulos(ActiveFooting, i, ActiveBId, projectInfo, designSection, Layers, oP)
                End Select
                R.Add(Interaction)
            Next

            Return R

        End Function

        ''' <summary>
        ''' Same activity gating as the axial stage method, but it routes to the bearing-diameter
        ''' pile-list computation.
        ''' </summary>
        Public Function GenerateBearinglInteractionFactorForFootingPilesAtStage(
            ByRef ActiveFooting As FootingModule.Footing,
            ByRef stage As Integer,
            ByRef PileIndex As Integer,
            ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim StageIndex As Integer = Math.Min(ActiveFooting.IsActive.GetUpperBound(0), stage)
            If ActiveFooting.IsActive(StageIndex) = False Then
                'the current pile is Inactive at current stage.
                Return 1.0
            Else
                Return CalculateBearingInteractionEffectBetweenPileAndPileList(ActiveFooting.Piles(PileIndex).Element.MyPile, ActiveFooting.Piles, PileIndex, projectInfo)
            End If

        End Function

        ''' <summary>
        ''' Same subtract-and-floor combination as the axial list method, but with each pile's
        ''' bearing diameter. For example, neighbours at 0.95 and 0.7 give 1 - 0.05 - 0.3 = 0.65.
        ''' </summary>
        Public Function CalculateBearingInteractionEffectBetweenPileAndPileList(ByRef TargetPile As MOD_Helical.Helical_Pile, ByRef Piles As List(Of FootingModule.FootingPile), ByRef TargetPileIndex As Integer,
                                                                                ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim R1 As Double = 1.0
            If Piles.Count <= 1 Then
                Return R1 'the single pile factor.... only a single pile is supplied
            Else
                For k = 0 To Piles.Count - 1
                    If k <> TargetPileIndex Then
                        Dim xr = CalculateBearingInteractionEffectBetweenTwoPiles(Piles(k).Element.MyPile, TargetPile, projectInfo)
                        R1 += -(1 - xr)

                    End If
                Next
                R1 = Math.Max(R1, 0.1)
                Return R1
            End If
        End Function

        ''' <summary>
        ''' Identical overlap and log steps to the axial pairwise routine. Only the circle sizes
        ''' differ: they come from GetBearingDiameterBasic at index 0, times 4.
        ''' </summary>
        Public Function CalculateBearingInteractionEffectBetweenTwoPiles(ByRef PileThis As MOD_Helical.Helical_Pile, ByRef PileThat As MOD_Helical.Helical_Pile, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Ai, An, x, du, dn As Double
            Ai = PileThis.GetBearingDiameterBasic(0, projectInfo) * 4.0
            An = PileThat.GetBearingDiameterBasic(0, projectInfo) * 4.0
            x = GeometryHelpers.Area_InteresectionCircles(Ai, An, PileThis.X, PileThis.Y, PileThat.X, PileThat.Y)

            If x = 0.0 Then
                Return 1.0
            End If

            du = Math.PI / 4 * An ^ 2

            dn = (du - x) / du
            Return 2748 * Math.Log(dn) + 1
        End Function

        ''' <summary>
        ''' Replaces Critical with a fresh instance and folds every footing's extremes into it with
        ''' Max/Min. Because folding starts from the new instance's defaults, not from the first
        ''' footing, an empty list returns those defaults. Go by the pairings below, not by field
        ''' names. For example, MaxReaction collects each footing's MaxMomentX, and MinDz takes the
        ''' largest AgMax.
        ''' </summary>
        Public Sub SetCriticalSummaryResults(ByRef Critical As DeformationPlotHelpers.AxialCapacityTotals, ByRef FootingResults As List(Of DeformationPlotHelpers.DeformationPlot))
            Critical = New DeformationPlotHelpers.AxialCapacityTotals
            For Each Footing In FootingResults
                Critical.Dmax = Math.Max(Critical.Dmax, Footing.Dmax)
                Critical.Dxmax = Math.Max(Critical.Dxmax, Footing.Dxmax)
                Critical.MinDx = Math.Min(Critical.MinDx, Footing.DxMin)
                Critical.Dymax = Math.Max(Critical.Dymax, Footing.Dymax)
                Critical.MinDy = Math.Min(Critical.MinDy, Footing.DyMin)
                Critical.MinDz = Math.Max(Critical.MinDz, Footing.AgMax)
                Critical.MaxDz = Math.Min(Critical.MaxDz, Footing.AgMin)


                Critical.MaxRz = Math.Max(Critical.MaxRz, Footing.AoMax)
                Critical.MinRz = Math.Min(Critical.MinRz, Footing.AoMin)
                Critical.MaxMomentX = Math.Max(Critical.MaxMomentX, Footing.ApMax)
                Critical.MinMomentX = Math.Min(Critical.MinMomentX, Footing.ApMin)


                Critical.MaxReaction = Math.Max(Critical.MaxReaction, Footing.MaxMomentX)
                Critical.MinReaction = Math.Min(Critical.MinReaction, Footing.MinMomentX)
                Critical.MaxRx = Math.Max(Critical.MaxRx, Footing.MaxMomentY)
                Critical.MinRx = Math.Min(Critical.MinRx, Footing.MinMomentY)

                Critical.MaxStress = Math.Max(Critical.MaxStress, Footing.ArMax)
                Critical.MinStress = Math.Min(Critical.MinStress, Footing.ArMin)
                Critical.MaxStrain = Math.Max(Critical.MaxStrain, Footing.AsMax)
                Critical.MinStrain = Math.Min(Critical.MinStrain, Footing.AsMin)

                Critical.MaxPressure = Math.Max(Critical.MaxPressure, Footing.AkMax)
                Critical.MinPressure = Math.Min(Critical.MinPressure, Footing.AkMin)
            Next


        End Sub
        ''' <summary>
        ''' Folds the slab's shell coordinator extremes into a fresh Critical, using the same
        ''' default-start rule as the footing overload. The pressure fields are never assigned here,
        ''' so they keep their defaults.
        ''' </summary>
        Public Sub SetCriticalSummaryResults(ByRef Critical As DeformationPlotHelpers.AxialCapacityTotals, ByRef f2D As FootingModule.Footing)
            'Foundation slab results
            Critical = New DeformationPlotHelpers.AxialCapacityTotals
            For Each r1 In f2D.ShellCoordinators
                Critical.Dmax = Math.Max(Critical.Dmax, r1.Dmax)
                Critical.Dxmax = Math.Max(Critical.Dxmax, r1.Dxmax)
                Critical.MinDx = Math.Min(Critical.MinDx, r1.Dxmin)
                Critical.Dymax = Math.Max(Critical.Dymax, r1.Dymax)
                Critical.MinDy = Math.Min(Critical.MinDy, r1.Dymin)
                Critical.MinDz = Math.Max(Critical.MinDz, r1.Dzmax)
                Critical.MaxDz = Math.Min(Critical.MaxDz, r1.Dzmin)


                Critical.MaxRz = Math.Max(Critical.MaxRz, r1.m11max)
                Critical.MinRz = Math.Min(Critical.MinRz, r1.m11min)
                Critical.MaxMomentX = Math.Max(Critical.MaxMomentX, r1.m22max)
                Critical.MinMomentX = Math.Min(Critical.MinMomentX, r1.m22min)


                Critical.MaxReaction = Math.Max(Critical.MaxReaction, r1.s11max)
                Critical.MinReaction = Math.Min(Critical.MinReaction, r1.s11min)
                Critical.MaxRx = Math.Max(Critical.MaxRx, r1.s22max)
                Critical.MinRx = Math.Min(Critical.MinRx, r1.s22min)

                Critical.MaxStress = Math.Max(Critical.MaxStress, r1.q1max)
                Critical.MinStress = Math.Min(Critical.MinStress, r1.q1min)
                Critical.MaxStrain = Math.Max(Critical.MaxStrain, r1.q2max)
                Critical.MinStrain = Math.Min(Critical.MinStrain, r1.q2min)
            Next

        End Sub

        ''' <summary>
        ''' Takes a single ShellResults record from the importer. Each Max/Min compares it only
        ''' against the fresh instance's defaults.
        ''' </summary>
        Public Sub SetCriticalSummaryResults(ByRef Critical As DeformationPlotHelpers.AxialCapacityTotals, ByRef importer As FeModelImporter)
            'Foundation slab results
            Critical = New DeformationPlotHelpers.AxialCapacityTotals
            Dim r1 = importer.ShellResults
            Critical.Dmax = Math.Max(Critical.Dmax, r1.Dmax)
            Critical.Dxmax = Math.Max(Critical.Dxmax, r1.Dxmax)
            Critical.MinDx = Math.Min(Critical.MinDx, r1.Dxmin)
            Critical.Dymax = Math.Max(Critical.Dymax, r1.Dymax)
            Critical.MinDy = Math.Min(Critical.MinDy, r1.Dymin)
            Critical.MinDz = Math.Max(Critical.MinDz, r1.Dzmax)
            Critical.MaxDz = Math.Min(Critical.MaxDz, r1.Dzmin)


            Critical.MaxRz = Math.Max(Critical.MaxRz, r1.m11max)
            Critical.MinRz = Math.Min(Critical.MinRz, r1.m11min)
            Critical.MaxMomentX = Math.Max(Critical.MaxMomentX, r1.m22max)
            Critical.MinMomentX = Math.Min(Critical.MinMomentX, r1.m22min)


            Critical.MaxReaction = Math.Max(Critical.MaxReaction, r1.s11max)
            Critical.MinReaction = Math.Min(Critical.MinReaction, r1.s11min)
            Critical.MaxRx = Math.Max(Critical.MaxRx, r1.s22max)
            Critical.MinRx = Math.Min(Critical.MinRx, r1.s22min)

            Critical.MaxStress = Math.Max(Critical.MaxStress, r1.q1max)
            Critical.MinStress = Math.Min(Critical.MinStress, r1.q1min)
            Critical.MaxStrain = Math.Max(Critical.MaxStrain, r1.q2max)
            Critical.MinStrain = Math.Min(Critical.MinStrain, r1.q2min)

        End Sub

        ''' <summary>
        ''' Shared, so it can be called without an analyzer. It folds each pile cap's RES.Axial
        ''' totals field by field into a new instance and returns it. An empty list yields the
        ''' defaults.
        ''' </summary>
        Public Shared Function GetPileCapCriticalSummary(ByRef PileCaps As List(Of FootingModule.Footing)) As DeformationPlotHelpers.AxialCapacityTotals
            Dim R As DeformationPlotHelpers.AxialCapacityTotals = New DeformationPlotHelpers.AxialCapacityTotals
            For Each Footing In PileCaps
                Dim F = Footing.RES.Axial
                R.Dmax = Math.Max(R.Dmax, F.Dmax)
                R.Dxmax = Math.Max(R.Dxmax, F.Dxmax)
                R.MinDx = Math.Min(R.MinDx, F.MinDx)
                R.Dymax = Math.Max(R.Dymax, F.Dymax)
                R.MinDy = Math.Min(R.MinDy, F.MinDy)
                R.MinDz = Math.Max(R.MinDz, F.MinDz)
                R.MaxDz = Math.Min(R.MaxDz, F.MaxDz)


                R.MaxRz = Math.Max(R.MaxRz, F.MaxRz)
                R.MinRz = Math.Min(R.MinRz, F.MinRz)
                R.MaxMomentX = Math.Max(R.MaxMomentX, F.MaxMomentX)
                R.MinMomentX = Math.Min(R.MinMomentX, F.MinMomentX)


                R.MaxReaction = Math.Max(R.MaxReaction, F.MaxReaction)
                R.MinReaction = Math.Min(R.MinReaction, F.MinReaction)
                R.MaxRx = Math.Max(R.MaxRx, F.MaxRx)
                R.MinRx = Math.Min(R.MinRx, F.MinRx)

                R.MaxStress = Math.Max(R.MaxStress, F.MaxStress)
                R.MinStress = Math.Min(R.MinStress, F.MinStress)
                R.MaxStrain = Math.Max(R.MaxStrain, F.MaxStrain)
                R.MinStrain = Math.Min(R.MinStrain, F.MinStrain)
            Next

            Return R

        End Function

        Public Sub SummarizeCriticalLateralPileResultsFooting(ByRef Footing As FootingModule.Footing)
            ' Each pile is updated separately, and any exception is swallowed so that one failing
            ' pile does not stop the rest. A failed pile keeps whatever results it had.
            For Each Pile In Footing.Piles
                Try

                    Pile.Element.MyRes.UpdateAlllateralReported(Nothing, False) 'This additionally works with pullout condition but actually the values are not the same....
                Catch ex As Exception
                End Try

            Next


        End Sub

        ''' <summary>
        ''' Sets fixed and free lengths for every footing pile at one stage. A first pass flags
        ''' piles whose plan point satisfies PointIsWithinOffset, using a 0.2-diameter offset. It
        ''' also records a capped neighbour spacing for each pile. A second pass derives the fixed
        ''' length of flagged piles from that spacing and the tip soil's friction angle. Unflagged
        ''' piles are made almost fully fixed.
        ''' </summary>
        Public Sub SetFreeLengthForInternalPilesAuto(ByRef Stage As Integer, ByRef ActiveFooting As FootingModule.Footing, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Layers As List(Of EarthPressure.SoilLayer2), ByRef Series As LoadAnalysis.LoadSeries(), ByRef project As CountryLookup.ProjectModel)
            Dim boolPointsOf As New List(Of Boolean)
            Dim d, d1, ilo As Double, arr As New List(Of Double)
            Dim soilCodes As New SoilCodeDefaults.SoilCodeSet
            ' The soil code set is reset before the tip-soil lookups below read it.
            SoilCodeDefaults.Reset_SoilCode(soilCodes)
            Dim il As Integer = -1
            For Each Pile In ActiveFooting.Piles
                d1 = Pile.Element.MyPile.GetDiameterBasic(0, project.GeneralInfo) * 0.2
                boolPointsOf.Add(ActiveFooting.PointIsWithinOffset(Pile.Element.X, Pile.Element.Y, d1))
                ' il is advanced before use, so it starts at 0 and matches each pile's list
                ' position in ClosestPileDistance and arr.
                il += 1
                ' The spacing is capped at 1.2·d1, that is 0.24 diameters. For a 0.5 m pile, d1 =
                ' 0.1, so arr is at most 0.12.
                arr.Add(Math.Min(ActiveFooting.ClosestPileDistance(il), 1.2 * d1))
            Next
            For il = 0 To boolPointsOf.Count - 1
                If boolPointsOf(il) Then
                    Dim SoilAtTip As New EarthPressure.SoilLayer2(False)
                    With ActiveFooting.Piles(il)
                        Dim TipElevation = .GetPileTipElevation()
                        SoilAtTip = UnitConversions.SoilAt_XYZ(Stage, .Element.X, TipElevation, designSection, project.Borings(designSection.BoringIndex), Layers, soilCodes, True, designSection.UseCustomLineMode, False, False, project)
                        ' FrictionAngle is combined with π/4, so it is used in radians. Continuing
                        ' the example, φ = 30° gives tan(30°) ≈ 0.577, and ilo = 0.12 × 1.02 /
                        ' 0.577 ≈ 0.212.
                        ilo = arr(il) * 1.02 / Math.Tan(Math.PI / 4 - SoilAtTip.FrictionAngle / 2.0)
                        If .Element.MyPile.IsHelical() Then
                            ' Helical piles are raised to at least their anchor's minimum fixed
                            ' length.
                            ilo = Math.Max(ilo, CountryLookup.HelicalAnchors(.Element.MyPile.Index).Return_MinFixedLength())
                        End If

                        Dim PileLength = .Element.MyPile.GetLength()
                        ' Capping at the pile length keeps Lfree at zero or above, so Lfix + Lfree
                        ' always equals the length.
                        ilo = Math.Min(ilo, PileLength)
                        .Element.MyPile.Lfix = ilo
                        .Element.MyPile.Lfree = PileLength - ilo
                        ' Series is indexed by pile position, so it needs an entry for each pile.
                        ' Only flagged piles get 1.0 at this stage.
                        Series(il).Values(Stage) = 1.0
                    End With
                Else
                    Dim OuterPile = ActiveFooting.Piles(il)
                    Dim v = OuterPile.Element.MyPile.GetLength
                    d = Math.Min(d, v)
                    ' Unflagged piles keep just 0.005 free, and Lfix + Lfree still equals the full
                    ' length.
                    OuterPile.Element.MyPile.Lfix = v - 0.005
                    OuterPile.Element.MyPile.Lfree = 0.005
                End If
            Next
        End Sub


    End Class


    ' How a pile section is checked. No file gives the numbers: numbered in the order used here.
    ' The unit systems whose moduli scale by 1/Span² (1, 5 and 3, in the order the MOD_PyPile
    ' section routines test them).
    Friend Enum General_Geometry_Soil_TBM_Parameters As Integer
        KN_M = 1
        N_MM = 5
        KN_CM = 3
    End Enum
    ''' <summary>
    ''' Values are Steel = 0, Concrete = 1 and BeamULS = 2. They choose which material modulus sets
    ''' the Poulos stiffness ratio.
    ''' </summary>
    Public Enum enumSectionInterpreter
        Steel
        Concrete
        BeamULS
    End Enum
End Module
