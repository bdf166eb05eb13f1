Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Fills the stage's uWaveX and uWaveY, walking the stress points in index order until the
        ''' first point whose SVeff is positive; that point and every later one keep zero. A point
        ''' gets a load only where its Z falls in one of two Taz bands. The load is its width times
        ''' TawEff, split into cos and sin parts by the angle tw0. tw0 and tawo are only read.
        ''' SVeff, Z, xWidth and yWidth must reach uWaveX's upper bound.
        ''' </summary>
        Public Sub PassWaveResultsToHelicalPileResultsStopAtVerticalStressGreaterThanZero(ByRef Stage As Integer, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByRef Taz As DeformationPlotHelpers.PileRecord, ByRef tw0 As Double, ByVal AutoFindTawo As Boolean, ByRef tawo As Double)

            Dim coun As Integer

            ' Zeroed first because the loops below add with +=; without this, values left by an
            ' earlier call on the same stage would accumulate.
            For coun = 0 To pileResults.StressPoints(Stage).uWaveX.GetUpperBound(0)
                pileResults.StressPoints(Stage).uWaveX(coun) = 0
                pileResults.StressPoints(Stage).uWaveY(coun) = 0
            Next


            ' Without AutoFindTawo, every point before the first positive SVeff is checked against
            ' the Taz bands; the Else branch adds a cap at tawo.
            If AutoFindTawo = False Then

                For coun = 0 To pileResults.StressPoints(Stage).uWaveX.GetUpperBound(0)


                    ' Tested before the band check, so the first point with positive SVeff ends
                    ' the walk and gets no load even if it lies inside a band.
                    If pileResults.StressPoints(Stage).SVeff(coun) > 0 Then
                        pileResults.StressPoints(Stage).uWaveX(coun) = 0
                        pileResults.StressPoints(Stage).uWaveY(coun) = 0
                        Exit For
                    End If

                    ' Each branch that uses TawEff assigns it first, so no value carries over from
                    ' an earlier point.
                    Dim TawEff As Double

                    ' Lower band, Taz.Spacing to Taz.Depth inclusive; a Z exactly at Taz.Spacing
                    ' is taken here, not by the ElseIf.
                    If pileResults.StressPoints(Stage).Z(coun) <= Taz.Depth = True And pileResults.StressPoints(Stage).Z(coun) >= Taz.Spacing = True Then

                        ' Find_VALinBetweenX gets the pairs (Taz.Spacing, Taz.Radius) and
                        ' (Taz.Depth, 0). The ElseIf band passes (Taz.Height, Taz.Thickness) and
                        ' (Taz.Spacing, Taz.Radius), so both bands share Taz.Radius at
                        ' Taz.Spacing.
                        TawEff = GeometryHelpers.Find_VALinBetweenX(pileResults.StressPoints(Stage).Z(coun), Taz.Spacing, Taz.Radius, Taz.Depth, 0)
                        ' Math.Cos and Math.Sin take radians. For example, xWidth 0.5, yWidth 0.5,
                        ' TawEff 2 and tw0 0 give uWaveX 1 and uWaveY 0; tw0 of Math.PI / 2 gives
                        ' about 0 and 1.
                        pileResults.StressPoints(Stage).uWaveX(coun) += pileResults.StressPoints(Stage).xWidth(coun) * TawEff * Math.Cos(tw0)
                        pileResults.StressPoints(Stage).uWaveY(coun) += pileResults.StressPoints(Stage).yWidth(coun) * TawEff * Math.Sin(tw0)

                    ElseIf pileResults.StressPoints(Stage).Z(coun) < Taz.Spacing = True And pileResults.StressPoints(Stage).Z(coun) >= Taz.Height = True Then

                        ' Upper band, from Taz.Height up to but not including Taz.Spacing. Points
                        ' outside both bands keep zero.
                        TawEff = GeometryHelpers.Find_VALinBetweenX(pileResults.StressPoints(Stage).Z(coun), Taz.Height, Taz.Thickness, Taz.Spacing, Taz.Radius)
                        pileResults.StressPoints(Stage).uWaveX(coun) += pileResults.StressPoints(Stage).xWidth(coun) * TawEff * Math.Cos(tw0)
                        pileResults.StressPoints(Stage).uWaveY(coun) += pileResults.StressPoints(Stage).yWidth(coun) * TawEff * Math.Sin(tw0)

                    Else

                    End If


                Next

            Else

                ' Same walk and bands as above, but points with Z greater than tawo are passed
                ' over without ending the walk.
                For coun = 0 To pileResults.StressPoints(Stage).uWaveX.GetUpperBound(0)

                    If pileResults.StressPoints(Stage).SVeff(coun) > 0 Then
                        pileResults.StressPoints(Stage).uWaveX(coun) = 0
                        pileResults.StressPoints(Stage).uWaveY(coun) = 0
                        Exit For
                    End If


                    Dim TawEff As Double

                    If pileResults.StressPoints(Stage).Z(coun) <= tawo Then

                        If pileResults.StressPoints(Stage).Z(coun) <= Taz.Depth = True And pileResults.StressPoints(Stage).Z(coun) >= Taz.Spacing = True Then

                            TawEff = GeometryHelpers.Find_VALinBetweenX(pileResults.StressPoints(Stage).Z(coun), Taz.Spacing, Taz.Radius, Taz.Depth, 0)
                            pileResults.StressPoints(Stage).uWaveX(coun) += pileResults.StressPoints(Stage).xWidth(coun) * TawEff * Math.Cos(tw0)
                            pileResults.StressPoints(Stage).uWaveY(coun) += pileResults.StressPoints(Stage).yWidth(coun) * TawEff * Math.Sin(tw0)

                        ElseIf pileResults.StressPoints(Stage).Z(coun) < Taz.Spacing = True And pileResults.StressPoints(Stage).Z(coun) >= Taz.Height = True Then

                            TawEff = GeometryHelpers.Find_VALinBetweenX(pileResults.StressPoints(Stage).Z(coun), Taz.Height, Taz.Thickness, Taz.Spacing, Taz.Radius)
                            pileResults.StressPoints(Stage).uWaveX(coun) += pileResults.StressPoints(Stage).xWidth(coun) * TawEff * Math.Cos(tw0)
                            pileResults.StressPoints(Stage).uWaveY(coun) += pileResults.StressPoints(Stage).yWidth(coun) * TawEff * Math.Sin(tw0)

                        Else

                        End If

                    End If

                Next

            End If

        End Sub
        ''' <summary>
        ''' Turns the wave and flow intensities on one stress point into trapezoidal staged loads,
        ''' one for each pair of neighbouring nodes i - 1 and i, active at Stage. Start intensities
        ''' come from node i - 1 and finish intensities from node i, each the sum of wave and flow.
        ''' Start and finish positions are straight-line distances from node 0. The loads end up in
        ''' both Segments and StageSegments of the returned LoadCalculator.
        ''' </summary>
        Public Shared Function GenerateWaveTrapLoadForLateralAnalysis(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef Piles As MOD_Helical.Helical_Pile, ByRef lg As SummaryTableBuilder.DesignSection, ByRef Stage As Integer) As SummaryTableBuilder.LoadCalculator

            Dim WaveLoads As New SummaryTableBuilder.LoadCalculator


            ' A pile inactive at Stage gets a new LoadCalculator with no loads added.
            If Piles.IsActive(Stage) = False Then

                Return WaveLoads

            End If


            ' Starts at 1 because each segment also reads node i - 1. uFlowX, uFlowY, X, Y and Z
            ' must reach uWaveX's upper bound.
            For i As Integer = 1 To stressPoint.uWaveX.GetUpperBound(0)


                Dim NewTrapLoad As New Loads.StagedLoad
                NewTrapLoad.Type = ES_DistributedLoadType.trapezoidal
                ' Stage arrays are sized to the design section's stage count before Stage is
                ' indexed below.
                NewTrapLoad.ResetStages(lg.GetNumberOfStages)

                ' Each "= 0 = False" test is true for a nonzero value. A segment is skipped only
                ' when all eight values are zero. A segment with only one loaded end still gets a
                ' load that falls to zero at the other end.
                If stressPoint.uWaveX(i) = 0 = False Or stressPoint.uWaveY(i) = 0 = False Or stressPoint.uFlowX(i) = 0 = False Or stressPoint.uFlowY(i) = 0 = False Or
                   stressPoint.uWaveX(i - 1) = 0 = False Or stressPoint.uWaveY(i - 1) = 0 = False Or stressPoint.uFlowX(i - 1) = 0 = False Or stressPoint.uFlowY(i - 1) = 0 = False Then

                    NewTrapLoad.IsActive(Stage) = True
                    NewTrapLoad.name = "Stress Load on Node " & i
                    NewTrapLoad.IsSameAllStages = False

                    ' For example, uWaveX(i - 1) 1.2 and uFlowX(i - 1) 0.3 give Qxs 1.5; Qxf, Qys
                    ' and Qyf are the same sum for their own node and axis.
                    NewTrapLoad.Qxs(Stage) = stressPoint.uWaveX(i - 1) + stressPoint.uFlowX(i - 1)
                    NewTrapLoad.Qxf(Stage) = stressPoint.uWaveX(i) + stressPoint.uFlowX(i)
                    NewTrapLoad.Qys(Stage) = stressPoint.uWaveY(i - 1) + stressPoint.uFlowY(i - 1)
                    NewTrapLoad.Qyf(Stage) = stressPoint.uWaveY(i) + stressPoint.uFlowY(i)

                    Dim Lsi, Lfi As Double

                    ' Both positions are measured from node 0, not from the previous node. With
                    ' nodes at Z 0, 3 and 4 on one vertical line, the segment for i = 2 runs from
                    ' 3 to 4.
                    Lsi = DistanceBetweenStressNodes(0, i - 1, stressPoint)
                    Lfi = DistanceBetweenStressNodes(0, i, stressPoint)

                    GeometryHelpers.ArraySetVal(NewTrapLoad.Li, Lsi)
                    GeometryHelpers.ArraySetVal(NewTrapLoad.Lf, Lfi)

                    WaveLoads.Segments.Add(NewTrapLoad)

                End If

            Next

            ' The same loads are appended to StageSegments after the loop, so both lists hold the
            ' full set.
            If IsNothing(WaveLoads.Segments) = False Then

                WaveLoads.StageSegments.AddRange(WaveLoads.Segments)

            End If

            Return WaveLoads

        End Function
        Public Shared Function DistanceBetweenStressNodes(ByRef NodeStart As Integer, ByRef NodeEnd As Integer, ByRef stressPoint As MOD_HelicalPileResults.StressPoint) As Double

            Return Math.Sqrt((stressPoint.X(NodeEnd) - stressPoint.X(NodeStart)) ^ 2 + (stressPoint.Y(NodeEnd) - stressPoint.Y(NodeStart)) ^ 2 + (stressPoint.Z(NodeEnd) - stressPoint.Z(NodeStart)) ^ 2)

        End Function

        ''' <summary>
        ''' Finds the nearest other pile whose projection point from FindProjectionPointToLine lies
        ''' on the line and within one basic diameter of this pile. It returns that pile's distance
        ''' to its projection point, or 0 when no other pile qualifies. The entry at PileIndex is
        ''' skipped.
        ''' </summary>
        Public Shared Function ClearDistanceBetweenPilesForWaterFlow(ByRef Piles As MOD_Helical.Helical_Pile, ByRef PileIndex As Integer, ByRef FootingPiles As List(Of FootingModule.FootingPile), ByRef _project As ProjectInfoHelper.ProjectInfo2, ByRef z0 As Double, ByRef ds As CountryLookup.ProjectModel) As Double

            Dim ClearDistance, ClearDistanceDefault, PerpendicularDistance As Double
            Dim CalcAttackingFlow As Boolean
            ' The width of the accepted band, taken as the basic diameter at stage 0.
            ClearDistanceDefault = Piles.GetDiameterBasic(0, _project)
            ' Starting value for the minimum; a distance is recorded only if it is below 999.
            ClearDistance = 999
            CalcAttackingFlow = False

            For i As Integer = 0 To FootingPiles.Count - 1 Step 1
                If i <> PileIndex Then

                    Dim OnLine As Boolean
                    Dim x0, y0 As Double

                    ' Arguments go as Piles.Y then Piles.X, with z0; x0 and y0 come back as the
                    ' projection point.
                    OnLine = GeometryHelpers.FindProjectionPointToLine(Piles.Y, Piles.X, z0, FootingPiles(i).Element.X, FootingPiles(i).Element.Y, x0, y0)

                    If OnLine = True Then

                        PerpendicularDistance = Math.Sqrt((Piles.X - x0) ^ 2 + (Piles.Y - y0) ^ 2)

                        ' For example, a diameter of 0.3 accepts a projection point 0.2 from this
                        ' pile and ignores one 0.4 away.
                        If PerpendicularDistance <= ClearDistanceDefault Then

                            Dim ParallelDistance As Double
                            ParallelDistance = Math.Sqrt((FootingPiles(i).Element.X - x0) ^ 2 + (FootingPiles(i).Element.Y - y0) ^ 2)

                            ' Keeps the smallest distance over all accepted piles; accepted
                            ' distances 2.0 and 1.4 return 1.4.
                            If ParallelDistance < ClearDistance Then

                                CalcAttackingFlow = True
                                ClearDistance = ParallelDistance

                            End If

                        End If

                    End If

                End If
            Next

            ' The flag separates "none found" from a found distance, so 0 is returned instead of
            ' the 999 starting value.
            If CalcAttackingFlow = True Then

                Return ClearDistance

            Else

                Return 0

            End If

        End Function
        ''' <summary>
        ''' Sweeps the embedded length Lfix in EmbOffset steps, from the span the helices occupy up
        ''' to H. Each step records the smallest allowable and ultimate compression and tension in
        ''' Analize's depth arrays. It then works out the required compression and tension and
        ''' re-analyses the first recorded depth that meets both. EmbOffset must be greater than
        ''' zero. Piles.Lfix is left at the last length analysed.
        ''' </summary>
        Public Sub CalculateSupportCapacityDepthAnalysis(ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef Piles As MOD_Helical.Helical_Pile, ByRef EmbSTART As Double, ByRef EmbOffset As Double, ByRef Analize As MOD_HelicalPileResults.HelicalPileResults, ByRef MC As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef lg As SummaryTableBuilder.DesignSection, ByRef LC As Loads.LoadGroup, ByRef FrictionArt As Boolean, ByRef ds As CountryLookup.ProjectModel, ByRef WaveTrapLoadsForLateralAnalysis As SummaryTableBuilder.LoadCalculator, ByVal justcapacity As Boolean)

            Dim LF As Double = Piles.Lfree
            Dim Lstart As Double = 0
            Dim EndDepth As Integer
            Dim Otp As Double = Piles.Lfix

            Dim H As Double = Math.Max((EmbSTART - LF), 0)

            ' Cleared so ReDim Preserve grows these arrays from index 0 for this sweep.
            Analize.FdepthCOMP = Nothing
            Analize.FdepthCOMP_ULT = Nothing
            Analize.FdepthTEN = Nothing
            Analize.Zdepth = Nothing

            ' One entry per stage; the entries are not filled here before each capacity call
            ' receives the array.
            Dim RRPELIK(Piles.IsActive.GetUpperBound(0)) As FormulaFormatting.FractionBuilder

            ' With different plates, the spacing of each plate after the first is summed; spacings
            ' 0.8 and 1.0 after plate 0 give 1.8.
            If CountryLookup.HelicalAnchors(Piles.Index).UseDifferentPlates = True Then

                For i As Integer = 0 To CountryLookup.HelicalAnchors(Piles.Index).MyPlates.Count - 1 Step 1
                    If i > 0 Then
                        Lstart += CountryLookup.HelicalAnchors(Piles.Index).MyPlates(i).S
                    End If
                Next

            Else

                ' Equal spacing: 4 helices at 0.75 give 0.75 × 3 = 2.25.
                Lstart = CountryLookup.HelicalAnchors(Piles.Index).MyPlates(0).S * (CountryLookup.HelicalAnchors(Piles.Index).Nhelix - 1)

            End If

            Lstart += CountryLookup.HelicalAnchors(Piles.Index).InitialOffset

            ' When HasExternalPipe or HasExternalRC is set, Piles.Lexternal is added to the
            ' starting length.
            If CountryLookup.HelicalAnchors(Piles.Index).HasExternalPipe = True Or CountryLookup.HelicalAnchors(Piles.Index).HasExternalRC = True Then
                Lstart += Piles.Lexternal
            End If

            ' H is lifted to at least Lstart. With EmbSTART - LF of 1.0 and Lstart 1.8, the sweep
            ' runs once, at 1.8.
            H = Math.Max(H, Lstart)
            Dim LastCheckedStage As Integer = Piles.IsActive.GetUpperBound(0)
            ' Starts at -1 so the first increment lands on index 0; afterwards coun2 is the last
            ' filled index.
            Dim coun2 As Integer = -1

            ' With Settlement_UseForOptimization, each depth also gets settlement analysis, and
            ' its allowable compression may be lowered by the P-y check. The Else branch records
            ' capacities only.
            If MC(0).Settlement_UseForOptimization = True Then

                For i As Double = Lstart To H Step EmbOffset

                    Piles.Lfix = i
                    Call CalculateCapacitiesBase(ds, lg, CountryLookup.HelicalAnchors, ds.Borings(lg.BoringIndex), soilLayers, RRPELIK, Piles, Analize, LastCheckedStage, MC, FrictionArt, justcapacity, Nothing, Nothing, True)

                    coun2 += 1
                    ReDim Preserve Analize.FdepthCOMP(coun2)
                    ReDim Preserve Analize.FdepthCOMP_ULT(coun2)
                    ReDim Preserve Analize.FdepthTEN(coun2)
                    ReDim Preserve Analize.FdepthTEN_ULT(coun2)
                    ReDim Preserve Analize.Zdepth(coun2)

                    ' Zdepth holds the total depth: the free length LF plus the embedded length i.
                    Analize.Zdepth(coun2) = LF + i
                    Analize.FdepthCOMP(coun2) = GeometryHelpers.Array_FindMin(Analize.PallGEO)
                    Analize.FdepthCOMP_ULT(coun2) = GeometryHelpers.Array_FindMin(Analize.PultGEO)
                    Analize.FdepthTEN(coun2) = GeometryHelpers.Array_FindMin(Analize.PallGEOtension)
                    Analize.FdepthTEN_ULT(coun2) = GeometryHelpers.Array_FindMin(Analize.PultGEOtension)

                    ' These calls follow the capacity call, so they work on the results for the
                    ' current Lfix.
                    Call PerformSettlementAnalysis(soilLayers, Piles, lg, MC, Analize, justcapacity, ds)

                    SettlementAnalysis_PassCriticalValuesToDS(Analize, MC)
                    SetStressRatios_PYresponseList(lg, Analize, LC)

                    Dim MyTemp As Double = 0

                    ' MyTemp starts at 0 at each depth. A critical P-y value found here caps the
                    ' allowable: 500 with MyTemp 420 becomes 420.
                    If PYresponseList_CriticalPallGEO(lg, MyTemp, Analize, LC) = True Then
                        Analize.FdepthCOMP(coun2) = Math.Min(Analize.FdepthCOMP(coun2), MyTemp)
                    Else

                    End If

                Next

                ' EndDepth is taken before the closing pass below and later bounds the search. An
                ' entry appended by that pass is therefore not among the candidates.
                EndDepth = Analize.Zdepth.GetUpperBound(0)

                ' For example, Lstart 1.8, H 10, EmbOffset 3 and LF 0 record 1.8, 4.8 and 7.8.
                ' Since 7.8 is below 10, the closing pass runs. Zdepth includes LF; H does not.
                If Analize.Zdepth(EndDepth) < H Then

                    ' The closing pass uses the Lfix the pile had on entry, and records Zdepth as
                    ' that Lfix without LF.
                    Piles.Lfix = Otp

                    Call CalculateCapacitiesBase(ds, lg, CountryLookup.HelicalAnchors, ds.Borings(lg.BoringIndex), soilLayers, RRPELIK, Piles, Analize, LastCheckedStage, MC, FrictionArt, justcapacity, Nothing, Nothing, True)

                    coun2 += 1
                    ReDim Preserve Analize.FdepthCOMP(coun2)
                    ReDim Preserve Analize.FdepthCOMP_ULT(coun2)
                    ReDim Preserve Analize.FdepthTEN(coun2)
                    ReDim Preserve Analize.FdepthTEN_ULT(coun2)
                    ReDim Preserve Analize.Zdepth(coun2)

                    Analize.Zdepth(coun2) = Otp
                    Analize.FdepthCOMP(coun2) = GeometryHelpers.Array_FindMin(Analize.PallGEO)
                    Analize.FdepthCOMP_ULT(coun2) = GeometryHelpers.Array_FindMin(Analize.PultGEO)
                    Analize.FdepthTEN(coun2) = GeometryHelpers.Array_FindMin(Analize.PallGEOtension)
                    Analize.FdepthTEN_ULT(coun2) = GeometryHelpers.Array_FindMin(Analize.PultGEOtension)

                    Call PerformSettlementAnalysis(soilLayers, Piles, lg, MC, Analize, justcapacity, ds)

                    SettlementAnalysis_PassCriticalValuesToDS(Analize, MC)
                    SetStressRatios_PYresponseList(lg, Analize, LC)

                    Dim MyTemp As Double = 0

                    If PYresponseList_CriticalPallGEO(lg, MyTemp, Analize, LC) = True Then
                        Analize.FdepthCOMP(coun2) = Math.Min(Analize.FdepthCOMP(coun2), MyTemp)
                    Else

                    End If

                End If


            Else

                ' Same sweep and closing pass as above, recording capacities only.
                For i As Double = Lstart To H Step EmbOffset

                    Piles.Lfix = i
                    Call CalculateCapacitiesBase(ds, lg, CountryLookup.HelicalAnchors, ds.Borings(lg.BoringIndex), soilLayers, RRPELIK, Piles, Analize, LastCheckedStage, MC, FrictionArt, justcapacity, Nothing, Nothing, True)

                    coun2 += 1
                    ReDim Preserve Analize.FdepthCOMP(coun2)
                    ReDim Preserve Analize.FdepthCOMP_ULT(coun2)
                    ReDim Preserve Analize.FdepthTEN(coun2)
                    ReDim Preserve Analize.FdepthTEN_ULT(coun2)
                    ReDim Preserve Analize.Zdepth(coun2)

                    Analize.Zdepth(coun2) = LF + i
                    Analize.FdepthCOMP(coun2) = GeometryHelpers.Array_FindMin(Analize.PallGEO)
                    Analize.FdepthCOMP_ULT(coun2) = GeometryHelpers.Array_FindMin(Analize.PultGEO)
                    Analize.FdepthTEN(coun2) = GeometryHelpers.Array_FindMin(Analize.PallGEOtension)
                    Analize.FdepthTEN_ULT(coun2) = GeometryHelpers.Array_FindMin(Analize.PultGEOtension)

                Next

                EndDepth = Analize.Zdepth.GetUpperBound(0)

                If Analize.Zdepth(EndDepth) < H Then

                    Piles.Lfix = Otp

                    Call CalculateCapacitiesBase(ds, lg, CountryLookup.HelicalAnchors, ds.Borings(lg.BoringIndex), soilLayers, RRPELIK, Piles, Analize, LastCheckedStage, MC, FrictionArt, justcapacity, Nothing, Nothing, True)

                    coun2 += 1
                    ReDim Preserve Analize.FdepthCOMP(coun2)
                    ReDim Preserve Analize.FdepthCOMP_ULT(coun2)
                    ReDim Preserve Analize.FdepthTEN(coun2)
                    ReDim Preserve Analize.FdepthTEN_ULT(coun2)
                    ReDim Preserve Analize.Zdepth(coun2)

                    Analize.Zdepth(coun2) = Otp
                    Analize.FdepthCOMP(coun2) = GeometryHelpers.Array_FindMin(Analize.PallGEO)
                    Analize.FdepthCOMP_ULT(coun2) = GeometryHelpers.Array_FindMin(Analize.PultGEO)
                    Analize.FdepthTEN(coun2) = GeometryHelpers.Array_FindMin(Analize.PallGEOtension)
                    Analize.FdepthTEN_ULT(coun2) = GeometryHelpers.Array_FindMin(Analize.PultGEOtension)

                End If


            End If

            'Maximum Compressive needed Stress

            Dim NeedAxial, NeedShear As Double

            ' Required compression is the largest AxialPrimary. Required tension starts as the
            ' smallest AxialSecondary.
            NeedAxial = GeometryHelpers.Array_FindMax(LC.AxialPrimary)
            NeedShear = GeometryHelpers.Array_FindMin(LC.AxialSecondary)

            Dim BoringPass As Integer = -1

            ' Called before the clamps, so they also apply to any change it makes; BoringPass is
            ' still -1 here.
            AddTrapezoidalAxialLoadsToRequiredAxial(BoringPass, lg, WaveTrapLoadsForLateralAnalysis, NeedAxial, NeedShear)


            ' A negative largest primary load needs no compression capacity.
            If NeedAxial < 0 Then
                NeedAxial = 0
            End If

            ' NeedShear becomes a non-negative magnitude: -80 gives 80, and any positive value
            ' gives 0.
            If NeedShear > 0 Then
                NeedShear = 0
            Else
                NeedShear = Math.Abs(NeedShear)
            End If

            ' Reused as the last index searched.
            BoringPass = EndDepth

            ' Depths ascend, so the first index passing both checks is the shallowest. It is
            ' re-analysed so Piles and Analize hold that design. The loop stops only when the
            ' smallest allowable tension is then positive; otherwise it tries later depths. If
            ' none passes, Piles.Lfix keeps its value from the sweep.
            For i As Integer = 0 To BoringPass

                If Analize.FdepthCOMP(i) >= NeedAxial = True And Analize.FdepthTEN(i) >= NeedShear = True Then

                    ' Converts the recorded total depth back to an embedded length.
                    Piles.Lfix = Analize.Zdepth(i) - LF

                    Call CalculateCapacitiesBase(ds, lg, CountryLookup.HelicalAnchors, ds.Borings(lg.BoringIndex), soilLayers, Analize.MyXML, Piles, Analize, LastCheckedStage, MC, FrictionArt, justcapacity, Nothing, Nothing, True)

                    If GeometryHelpers.Array_FindMin(Analize.PallGEOtension) > 0 Then
                        Exit For

                    End If

                End If


            Next


        End Sub

    End Class


    ' Distributed load shapes. No file gives the number of the one used here.
    Public Enum ES_DistributedLoadType
        ''' <summary>
        ''' As the first member with no initializer, trapezoidal has the value 0.
        ''' GenerateWaveTrapLoadForLateralAnalysis gives it to every load it builds.
        ''' </summary>
        trapezoidal
    End Enum
End Module
