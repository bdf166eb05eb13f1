Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Builds the tension load-settlement curve for a cylinder-mode helical pile. It first
        ''' builds the last plate's response from its ultimate tension capacity. It then walks the
        ''' shaft segments between consecutive stress points. Each segment gets its own capacity and
        ''' p-y curve, plus an axial stiffness term. The set is passed to the tension iteration,
        ''' whose result is cut at Settlement_Ymax and scaled by a stored factor. Segments farther
        ''' from the base point than the last plate use shaft friction. Segments between that plate
        ''' and the base use cylinder friction.
        ''' </summary>
        Public Sub PerformSettlementAnalysis_CylinderDetailedModeTension(ByRef UID As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef gwt As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef pySoilprofiles As List(Of EarthPressure.SoilLayer2), ByRef myProPile As MOD_Helical.Helical_Anchor, ByRef pile As MOD_Helical.Helical_Pile, ByRef Settlement As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByVal OveralName As Boolean)
            ' The base point is the head (X, Y, Z) moved back by Lfree + Lfix along the pile axis,
            ' using the inclination Angle and the plan angle AnglePlan. With AnglePlan = 0 the
            ' plan offset falls entirely on X, because sin(0) = 0 leaves RR_BASE = pile.Y.
            Dim QQ_BASE As Double = pile.Z - (pile.Lfree + pile.Lfix) * Math.Sin(pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim PP_Point As Double = pile.X - (pile.Lfree + pile.Lfix) * Math.Cos(pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Math.Cos(GeometryHelpers.ToRadians(pile.AnglePlan))
            Dim RR_BASE As Double = pile.Y - (pile.Lfree + pile.Lfix) * Math.Cos(pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Math.Sin(GeometryHelpers.ToRadians(pile.AnglePlan))
            Dim POS() As MOD_HelicalPileResults.PYresponse
            Dim FirstMObilizationFlag As Integer = BinaryResources.GetInt(21)
            ' The last index of MyPlates is treated as the governing plate whose response seeds
            ' the others.
            Dim lastElementFEM As Integer = pile.MyPlates.GetUpperBound(0)
            Dim oUnitResponse As Double = pileResults.MyPlates(lastElementFEM).CAPGEOULT_TENS(UID)
            Dim pEy As Double = pile.MyPlates(lastElementFEM).peu
            Dim strainSoftening_EXP As Double = Settlement.Settlement_Shaft_EXP
            Dim Strain_Softening_ResidualAlaRandolfMurphy As Double = Settlement.Settlement_Shaft_RM
            ' Starts at 3 for the curve builders and is later overwritten with the upper bound of
            ' the last plate's y array.
            Dim NumBEctorDiameters As Integer = 3
            ' One response per plate, indexed like pile.MyPlates, so index lastElementFEM is the
            ' governing plate.
            Dim PileResponses(lastElementFEM) As MOD_HelicalPileResults.PYresponse

            Dim i, k, CountNowDebugger As Integer
            Dim PitemY As Double
            Dim TotalStressPointAlongPile As Integer
            Dim CalcDiameter As Double
            Dim PP, PatY As Double
            Dim FF, FF2 As Double
            Dim LastTIP As Boolean
            Dim DistanceFromStart As Double
            Dim TipDisturbance As Double
            Dim Hs() As Double

            ' Seeds the governing plate's response with its capacity and the stored mobilization
            ' flag, with no tip bearing, zero past pressure and a factor of 1.
            Call PassPtoPYresponse(PileResponses(lastElementFEM) _
             , oUnitResponse, FirstMObilizationFlag, BinaryResources.GetDouble(478), False, 0.0#, 1.0#)

            ' The disturbance factor stays 1.0 unless disturbance effects are enabled, in which
            ' case the handler's tension value for the last element replaces it.
            TipDisturbance = 1.0#
            If Settlement.ConsiderDisturbanceEffects = True Then
                TipDisturbance = CodeTables.PileHandler.Return_Installation_Distrurbance_EL_Tension(lastElementFEM)
            End If

            Call SetPYresponse_Plate(UID, PileResponses(lastElementFEM), pileResults.MyPlates(lastElementFEM), oUnitResponse, pEy, TipDisturbance, Settlement, NumBEctorDiameters, True, False, 0.0#, pile)
            ' Each plate's POS is its straight-line distance from the base point. The segment loop
            ' compares against these distances to decide which friction model applies.
            For i = 0 To lastElementFEM
                PileResponses(i).POS = Math.Sqrt((pile.MyPlates(i).X - PP_Point) ^ 2 + (pile.MyPlates(i).Z - QQ_BASE) ^ 2 + (pile.MyPlates(i).Y - RR_BASE) ^ 2)
            Next i
            ' The shaft diameter is the section's Dp, or the grout diameter when the shaft is
            ' grouted.
            CalcDiameter = myProPile.Dp
            If pile.ShaftIsGrouted = True Then CalcDiameter = pile.ShaftGroutDiameter


            'SET ALSO THE SHAFT FRICTION MOBILIZATION
            Dim PER As Double = BinaryResources.GetDouble(10) * CalcDiameter * designSection.ProjectInfo.Span
            If pile.ShaftIsGrouted = False And myProPile.SectionType > 0 Then
                PER = myProPile.PerimeterUser * designSection.ProjectInfo.Span
            End If
            ' Stress points run 0..TotalStressPointAlongPile, so there are
            ' TotalStressPointAlongPile segments (k-1, k), and POS is sized to match.
            TotalStressPointAlongPile = pileResults.StressPoints(UID).Z.GetUpperBound(0)

            ReDim POS(TotalStressPointAlongPile - 1)
            ' The segment counter starts at -1 and increments before use. Because k runs downward,
            ' POS(0) is the segment between the last two stress points.
            CountNowDebugger = -1
            Dim InelasticFFs() As Double
            ReDim InelasticFFs(TotalStressPointAlongPile - 1)
            Dim Ff_temp As Double
            Dim Ff2_Nak As Double
            FF = 0.0#
            Ff_temp = 0.0#

            Dim SkipStrainSoftened As Boolean
            ' This flag is set for a grouted shaft of limited length, an external pipe, an
            ' external RC section, or GeneralType 0 with at least one fin. In the loop it only
            ' makes each segment recompute PER from the perimeters at its two ends.
            If pile.ShaftIsGrouted = True And pile.ShaftGroutLimitLength = True Then SkipStrainSoftened = True
            If myProPile.HasExternalPipe = True Then SkipStrainSoftened = True
            If myProPile.HasExternalRC = True Then SkipStrainSoftened = True
            If pile.GeneralType = 0 Then
                If Not pile.MyFins Is Nothing Then
                    If pile.MyFins.Count > 0 Then SkipStrainSoftened = True
                End If
            End If

            For k = TotalStressPointAlongPile To 1 Step -1
                CountNowDebugger += 1
                PP = 0.0#
                PatY = 0.0#
                POS(CountNowDebugger).POS = Math.Sqrt((pileResults.StressPoints(UID).X(k - 1) - PP_Point) ^ 2 + (pileResults.StressPoints(UID).Z(k - 1) - QQ_BASE) ^ 2 + (pileResults.StressPoints(UID).Y(k - 1) - RR_BASE) ^ 2)
                LastTIP = False
                ' A segment farther from the base than the governing plate takes shaft friction on
                ' PER. Otherwise it takes cylinder friction, and LastTIP marks it for the cylinder
                ' curve further down.
                If POS(CountNowDebugger).POS > PileResponses(lastElementFEM).POS Then
                    PP = 0.0#
                    If SkipStrainSoftened = True Then
                        Dim CalculatedPER1 As Double = Return_ShaftGroutPerimeterAtPoint(pileResults.StressPoints(UID), k - 1, myProPile, designSection, pile, Nothing)
                        Dim CalculatedPER2 As Double = Return_ShaftGroutPerimeterAtPoint(pileResults.StressPoints(UID), k, myProPile, designSection, pile, Nothing)
                        ' Combines the perimeters at the segment's two stress points into one
                        ' segment perimeter.
                        PER = BinaryResources.GetDouble(17) * (CalculatedPER1 + CalculatedPER2)
                    End If
                    ' PatY is reset to zero above and comes back from the integration. Its value
                    ' gates the stiffness step at the end of the loop.
                    PP = IntegrateStressPointsShaftFriction(pileResults.StressPoints(UID), k - 1, k, PER, PatY)
                    ' Shaft-friction and cylinder-friction capacities are summed separately here
                    ' and in the other branch, while FF holds their total.
                    FF2 += PP
                Else
                    If SkipStrainSoftened = True Then
                        Dim CalculatedPER1 As Double = Return_ShaftGroutPerimeterAtPoint(pileResults.StressPoints(UID), k - 1, myProPile, designSection, pile, Nothing)
                        Dim CalculatedPER2 As Double = Return_ShaftGroutPerimeterAtPoint(pileResults.StressPoints(UID), k, myProPile, designSection, pile, Nothing)
                        PER = BinaryResources.GetDouble(17) * (CalculatedPER1 + CalculatedPER2)
                    End If
                    PP = IntegrateStressPointsCylinderFriction(pileResults.StressPoints(UID), k - 1, k, PatY, designSection.ProjectInfo)
                    LastTIP = True
                    Ff2_Nak += PP
                End If
                FF = FF + PP
                Ff_temp += PatY
                ' Seeds this segment's response with its own capacity, using the same mobilization
                ' flag as the plate.
                Call PassPtoPYresponse(POS(CountNowDebugger) _
                , PP, FirstMObilizationFlag, BinaryResources.GetDouble(478), False, 0.0#, 1.0#)

                ' Segments with zero capacity get no curve and keep only the seeded response.
                If PP > 0.0# Then
                    ' Evaluates to E/2 multiplied by (1 + Poisson ratio). E comes from the soil
                    ' model of layer SL(k) at the effective vertical stress of point k-1. For E =
                    ' 20000 and a ratio of 0.3 this gives 10000 * 1.3 = 13000.
                    PitemY = EarthPressure.SoilModel_ReturnE(pileResults.StressPoints(UID).SL(k), pileResults.StressPoints(UID).SVeff(k - 1), False) / 2.0# * (1.0# + pileResults.StressPoints(UID).SL(k).PoissonRatio)

                    If LastTIP = False Then
                        ' For a grouted shaft of limited length, the grout diameter at point k
                        ' divided by the span is passed as the diameter argument.
                        If pile.ShaftIsGrouted = True And pile.ShaftGroutLimitLength = True Then
                            Dim CalculatedPER2 As Double = Return_ShaftGroutDiameterAtPoint(pileResults.StressPoints(UID), k, myProPile, designSection, pile, OveralName, Nothing)
                            Dim grPerRatio As Double = CalculatedPER2 / designSection.ProjectInfo.Span
                            Call SetPYresponse_ShaftFriction(POS(CountNowDebugger), PitemY, PER, grPerRatio, NumBEctorDiameters, PP, PatY, designSection.ProjectInfo, pile.MyPlates(0).D, strainSoftening_EXP, Strain_Softening_ResidualAlaRandolfMurphy,
                             pileResults.StressPoints(UID).SL(k).Model, pileResults.StressPoints(UID).SL(k).UseStrainSoftening, pileResults.StressPoints(UID).SL(k), grPerRatio, Settlement, pile)
                        Else
                            ' All other shaft segments use the single diameter chosen before the
                            ' loop.
                            Call SetPYresponse_ShaftFriction(POS(CountNowDebugger), PitemY, PER, CalcDiameter, NumBEctorDiameters, PP, PatY, designSection.ProjectInfo, pile.MyPlates(0).D, strainSoftening_EXP,
                             Strain_Softening_ResidualAlaRandolfMurphy,
                             pileResults.StressPoints(UID).SL(k).Model, pileResults.StressPoints(UID).SL(k).UseStrainSoftening, pileResults.StressPoints(UID).SL(k), CalcDiameter, Settlement, pile)
                        End If
                    Else
                        ' The cylinder diameter is read by the segment counter, not by k. The
                        ' perimeter is formed the same way as the default PER, from that diameter
                        ' and the span.
                        Dim L As Double = pileResults.StressPoints(UID).D_Cylinder(CountNowDebugger)
                        Dim perr As Double = BinaryResources.GetDouble(10) * L * designSection.ProjectInfo.Span
                        Call SetPYresponse_ShaftFriction(POS(CountNowDebugger), PitemY, perr, L, NumBEctorDiameters, PP, PatY, designSection.ProjectInfo, pile.MyPlates(0).D, strainSoftening_EXP,
                             Strain_Softening_ResidualAlaRandolfMurphy,
                             pileResults.StressPoints(UID).SL(k).Model, pileResults.StressPoints(UID).SL(k).UseStrainSoftening, pileResults.StressPoints(UID).SL(k), L, Settlement, pile)
                    End If
                End If
                ' Only segments that returned a positive PatY get an axial stiffness term.
                ' InelasticFFs entries for the others stay zero.
                If PatY > 0.0# Then
                    DistanceFromStart = StressPointDistanceFromPileStart(pile, pileResults.StressPoints(UID), k - 1)
                    InelasticFFs(CountNowDebugger) = Kaxial_Shaft(UID, myProPile, PatY, Settlement, designSection.ProjectInfo, Settlement.Settlement_IncludeCorrosion, True, DistanceFromStart, pile, pileResults)
                End If
            Next k


            'SET SHAFT TENSION PYRESPONSE
            Dim tExtractFriction As Double = Kaxial_Shaft(UID, myProPile, pile.Lfree, Settlement, designSection.ProjectInfo, Settlement.Settlement_IncludeCorrosion, True, pile.Lfree - 1.0#, pile, pileResults)

            ' With more than one plate, every plate except the governing one gets the governing
            ' plate's y grid. Its P array is re-dimensioned to the same upper bound without
            ' Preserve, so it starts at zero.
            If lastElementFEM > 0 Then
                NumBEctorDiameters = PileResponses(lastElementFEM).y.GetUpperBound(0)
                For i = 0 To lastElementFEM - 1
                    ReDim PileResponses(i).P(NumBEctorDiameters)
                    Call GeometryHelpers.Array_Copy(PileResponses(lastElementFEM).y, PileResponses(i).y, 0.0#)
                Next i
            End If
            'GET X-Y INPUT STRESS-STRAIN
            Dim mode As Integer = BinaryResources.GetInt(21)
            ' Hs is still unset here and is passed in to be filled for the iteration that follows.
            Call SetYinputForPYresponse(PileResponses, POS, mode, Hs)


            ' Combines the plate responses, segment responses, stiffness terms and the tension
            ' extraction stiffness into the pile's overall response for this UID.
            Call IterateSettlementsDetailedMethod_TENSION(pileResults.PYresponse(UID), PileResponses, POS, InelasticFFs, tExtractFriction, Hs)

            'GET THE SETTLEMENT RESPONSE AS IT HAS BEEN CALCMULATED
            Dim maxsettlement As Double = Settlement.Settlement_Ymax
            For i = 0 To pileResults.PYresponse(UID).y.GetUpperBound(0)
                If pileResults.PYresponse(UID).y(i) > maxsettlement Then
                    ReDim Preserve pileResults.PYresponse(UID).y(i)
                    ReDim Preserve pileResults.PYresponse(UID).P(i)
                    Exit For
                End If
            Next i

            'CONVERT TO MM
            GeometryHelpers.Array_Multiply(pileResults.PYresponse(UID).y, BinaryResources.GetDouble(3))
        End Sub

        ''' <summary>
        ''' Builds a combined P-y curve point by point from the whole-pile response. At each point
        ''' it adds the altered response's resistance at the current displacement. When pyCurve has
        ''' a positive P(1), it also adds that curve's resistance. Each positive depth adds a spring
        ''' displacement for the load reached so far. Point 0 is fixed at the origin. pyCurve.P must
        ''' have at least two entries, since P(1) is read on every pass.
        ''' </summary>
        Public Sub IterateSettlements_SimpleCylinderMode(ByRef pResult As MOD_HelicalPileResults.PYresponse, ByRef OckelWholeResponse_P_y As MOD_HelicalPileResults.PYresponse, ByRef OckelAlteredResponse As MOD_HelicalPileResults.PYresponse, ByRef Depth_FullPileDisplacement As Double, ByRef Depth_FullPileDisplacement_FORWALL As Double, ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef Depth_FullPileDisplacement_FORWALLBack As Double)
            Dim TotalStressPointAlongPile As Integer
            Dim k As Integer
            TotalStressPointAlongPile = OckelWholeResponse_P_y.y.GetUpperBound(0)
            ' pResult takes the same upper bound as the whole response, so indexes
            ' 1..TotalStressPointAlongPile line up.
            Call ResizePYresponse(pResult, TotalStressPointAlongPile)
            pResult.y(0) = 0.0#
            pResult.P(0) = 0.0#

            Dim Pelement As Double
            Dim Yelement As Double
            Dim PatY As Double
            Dim SpringCapacity As Double

            For k = 1 To TotalStressPointAlongPile
                Pelement = OckelWholeResponse_P_y.P(k)
                Yelement = OckelWholeResponse_P_y.y(k)
                ' A positive depth adds the displacement DX_Spring returns for the element's own
                ' load, before any other resistance is added.
                If Depth_FullPileDisplacement > 0.0# Then
                    SpringCapacity = DX_Spring(Pelement, Depth_FullPileDisplacement)
                    Yelement = Yelement + SpringCapacity
                End If
                ' The altered response is read at the shifted displacement and its resistance is
                ' added to the load.
                PatY = ReturnPatY(OckelAlteredResponse, Yelement)
                Pelement = Pelement + PatY
                'get the backfilling line
                If pyCurve.P(1) > 0.0# Then
                    PatY = ReturnPatY(pyCurve, Yelement)
                    Pelement = Pelement + PatY
                    If Depth_FullPileDisplacement_FORWALLBack > 0.0# Then
                        SpringCapacity = DX_Spring(Pelement, Depth_FullPileDisplacement_FORWALLBack)
                        Yelement = Yelement + SpringCapacity
                    End If
                End If

                If Depth_FullPileDisplacement_FORWALL > 0.0# Then
                    SpringCapacity = DX_Spring(Pelement, Depth_FullPileDisplacement_FORWALL)
                    Yelement = Yelement + SpringCapacity
                End If
                pResult.P(k) = Pelement
                pResult.y(k) = Yelement
            Next k
        End Sub

        ''' <summary>
        ''' Builds the load-settlement curve for a pile with one tip plate and non-helical shaft
        ''' sections. The tip response uses compression or tension capacity, and compression adds
        ''' bearing, past pressure and disturbance. Each shaft segment gets a friction curve from
        ''' the perimeters and diameters stored on its stress points. Segments with positive PatY
        ''' get an axial stiffness from their non-helical section. The detailed iteration combines
        ''' everything. Only in tension is y then scaled by a stored factor, and a trailing zero
        ''' point dropped.
        ''' </summary>
        Public Sub PerformSettlementAnalysis_PlateModeNH(ByRef UID As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef gwt As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef pySoilprofiles As List(Of EarthPressure.SoilLayer2), ByRef IsTension As Boolean, ByRef pile As MOD_Helical.Helical_Pile, ByRef Settlement As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByRef project As CountryLookup.ProjectModel)
            Dim QQ_BASE As Double = pile.Z - (pile.Lfree + pile.Lfix) * Math.Sin(pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim PP_Point As Double = pile.X - (pile.Lfree + pile.Lfix) * Math.Cos(pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Math.Cos(GeometryHelpers.ToRadians(pile.AnglePlan))
            Dim RR_BASE As Double = pile.Y - (pile.Lfree + pile.Lfix) * Math.Cos(GeometryHelpers.ToRadians(pile.Angle)) * Math.Sin(GeometryHelpers.ToRadians(pile.AnglePlan))
            Dim P() As MOD_HelicalPileResults.PYresponse
            Dim k, CountNowDebugger As Integer
            Dim PitemY As Double
            Dim TotalStressPointAlongPile As Integer
            Dim FirstMObilizationFlag As Integer = BinaryResources.GetInt(21)
            Dim PP, PatY As Double
            Dim PER As Double
            Dim POS() As MOD_HelicalPileResults.PYresponse
            Dim InelasticPys() As Double
            ' These defaults are the compression values. pEy, the tip plate's D, is later passed
            ' to every shaft curve.
            Dim oUnitResponse As Double = pileResults.MyTipPlate.CAPGEOULT(UID)
            Dim uPEy As Double = pileResults.MyTipPlate.Ah
            Dim strainSoftening_EXP As Double = Settlement.Settlement_Shaft_EXP
            Dim Strain_Softening_ResidualAlaRandolfMurphy As Double = Settlement.Settlement_Shaft_RM
            Dim NumBEctorDiameters As Integer = 3
            Dim pEy As Double = pileResults.MyTipPlate.D
            Dim NonHelicalFlag As Integer = 1
            Dim PBeDisp As Double = 0.0#
            Dim TipBearing As Boolean = False
            Dim TipDisturbance As Double = 1.0#
            Dim FF As Double
            Dim STT2 As Double
            Dim pExiounFunction As Double
            Dim Hs() As Double

            ' Tension swaps in the tension capacity and sets NonHelicalFlag to -1 for the
            ' stiffness calls. Compression enables tip bearing with the net past pressure.
            If IsTension = True Then
                oUnitResponse = pileResults.MyTipPlate.CAPGEOULT_TENS(UID)
                uPEy = pileResults.MyTipPlate.Ah
                NonHelicalFlag = -1
            Else
                TipBearing = True
                PBeDisp = pileResults.MyTipPlate.ReturnNetPastPressure(UID)
                ' The handler's element-0 disturbance applies only when a handler exists. A custom
                ' tip response overrides it.
                If Settlement.ConsiderDisturbanceEffects = True Then
                    If CodeTables.PileHandler IsNot Nothing Then
                        TipDisturbance = CodeTables.PileHandler.Return_Installation_Distrurbance_EL(0)
                    End If
                End If
                If Settlement.ConsiderCustomTipResponse = True Then
                    TipDisturbance = Settlement.mTipElasticResponse
                End If
            End If

            ' STT2 scales the tip response and stays 1.0 unless one of the cases below applies.
            ' The soil-type check on the tip layer picks one stored factor in tension and another
            ' in compression. A compression pile with a different soil type gets a third factor
            ' only when PultGEO exceeds a stored threshold converted to the project's unit system.
            STT2 = 1.0#
            If IsTension = True Then
                If pileResults.MyTipPlate.MySL(UID).SoilType = BinaryResources.GetInt(16) Then STT2 = BinaryResources.GetDouble(320)
            ElseIf pileResults.MyTipPlate.MySL(UID).SoilType = BinaryResources.GetInt(16) Then
                STT2 = BinaryResources.GetDouble(308)
            Else
                If pileResults.PultGEO(UID) > BinaryResources.GetDouble(2742) * UnitConversions.DetermineUnitConvertorForce(2, designSection.ProjectInfo.UnitSystem) Then
                    STT2 = BinaryResources.GetDouble(485)
                End If
            End If

            ' Holds one element only, the tip plate.
            ReDim P(0)

            Call PassPtoPYresponse(P(0), oUnitResponse, FirstMObilizationFlag, BinaryResources.GetDouble(478), TipBearing, PBeDisp, STT2)
            Call SetPYresponse_Plate(UID, P(0), pileResults.MyTipPlate, oUnitResponse, uPEy, TipDisturbance, Settlement, NumBEctorDiameters, True, TipBearing, PBeDisp, pile)
            ' Stores the tip curve on the tip plate for this UID, passing the same stored factor
            ' that the tension branch later applies with Array_Multiply.
            GeometryHelpers.Array_Copy(P(0).P, pileResults.MyTipPlate.MyPY(UID).P, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(P(0).y, pileResults.MyTipPlate.MyPY(UID).y, BinaryResources.GetDouble(3))


            'SET ALSO THE SHAFT FRICTION MOBILIZATION
            TotalStressPointAlongPile = pileResults.StressPoints(UID).Z.GetUpperBound(0)
            ReDim POS(TotalStressPointAlongPile - 1)
            CountNowDebugger = -1
            ReDim InelasticPys(TotalStressPointAlongPile - 1)

            FF = 0.0#
            For k = TotalStressPointAlongPile To 1 Step -1
                CountNowDebugger += 1
                PP = 0.0#
                PatY = 0.0#
                ' The segment perimeter comes from the perimeters saved on the two bounding stress
                ' points.
                PER = BinaryResources.GetDouble(17) * (pileResults.StressPoints(UID).PER(k - 1) + pileResults.StressPoints(UID).PER(k))


                PP = IntegrateStressPointsShaftFriction(pileResults.StressPoints(UID), k - 1, k, PER, PatY)
                FF = FF + PP
                Call PassPtoPYresponse(POS(CountNowDebugger) _
                , PP, FirstMObilizationFlag, BinaryResources.GetDouble(478), False, 0.0#, 1.0#)

                ' Unlike the cylinder tension routine, stiffness is computed for every segment and
                ' with the soil-model flag set to True.
                PitemY = EarthPressure.SoilModel_ReturnE(pileResults.StressPoints(UID).SL(k), pileResults.StressPoints(UID).SVeff(k - 1), True) / 2.0# * (1.0# + pileResults.StressPoints(UID).SL(k).PoissonRatio)

                If PP > 0.0# Then
                    ' The curve diameter at point k is the larger of the shaft and fin diameters.
                    Dim qz As Double = pileResults.StressPoints(UID).D_Shaft(k)
                    qz = Math.Max(qz, pileResults.StressPoints(UID).D_FINS(k))
                    Dim grPerRatio As Double = qz
                    Call SetPYresponse_ShaftFriction(POS(CountNowDebugger), PitemY, PER, grPerRatio, NumBEctorDiameters, PP, PatY, designSection.ProjectInfo, pEy, strainSoftening_EXP, Strain_Softening_ResidualAlaRandolfMurphy,
                        pileResults.StressPoints(UID).SL(k).Model, pileResults.StressPoints(UID).SL(k).UseStrainSoftening, pileResults.StressPoints(UID).SL(k), grPerRatio, Settlement, pile)
                End If
                ' POS is filled after the curve is set. The curve builder does not depend on this
                ' distance.
                POS(CountNowDebugger).POS = Math.Sqrt((pileResults.StressPoints(UID).X(k - 1) - PP_Point) ^ 2 + (pileResults.StressPoints(UID).Z(k - 1) - QQ_BASE) ^ 2 + (pileResults.StressPoints(UID).Y(k - 1) - RR_BASE) ^ 2)

                If PatY > 0.0# Then
                    'FIND IF IT IS NON HELICAL SECTION TO MODIFY P-Y CURVE
                    Call StressPointDistanceFromPileStart(pile, pileResults.StressPoints(UID), k - 1)
                    ' For a tampered section, the reduction passed on is Count(percentageL,
                    ' PreviousSection, False) divided by Count, converted to Single. Other
                    ' sections pass False and a stored constant.
                    If pile.Li(pileResults.StressPoints(UID).NHsectionID(k - 1)).IsTampered = True Then
                        Dim NonHelicalReducedC As Object = CountryLookup.NonHelicalSections(pileResults.StressPoints(UID).NHsectionID(k - 1)).Count(pileResults.StressPoints(UID).percentageL(k - 1), pile.Li(pileResults.StressPoints(UID).NHsectionID(k - 1)).PreviousSection, False) / CountryLookup.NonHelicalSections(pileResults.StressPoints(UID).NHsectionID(k - 1)).Count
                        InelasticPys(CountNowDebugger) = Kaxial_NH(CountryLookup.NonHelicalSections()(pileResults.StressPoints(UID).NHsectionID(k - 1)), project, PatY, designSection.ProjectInfo, NonHelicalFlag, True, CSng(NonHelicalReducedC))
                    Else
                        InelasticPys(CountNowDebugger) = Kaxial_NH(CountryLookup.NonHelicalSections()(pileResults.StressPoints(UID).NHsectionID(k - 1)), project, PatY, designSection.ProjectInfo, NonHelicalFlag, False, BinaryResources.GetFloat(0))
                    End If
                End If
            Next k
            'GET X-Y INPUT STRESS-STRAIN
            SetYinputForPYresponse(P, POS, Math.Max(FirstMObilizationFlag, BinaryResources.GetInt(21)), Hs)

            ' Combines the tip response, the segment responses and the non-helical stiffness terms
            ' into the pile's overall response for this UID.
            IterateSettlementsDetailedMethod(pileResults.PYresponse(UID), P, POS, InelasticPys, pExiounFunction, Hs, False, BinaryResources.GetInt(71))

            ' Only tension results are scaled here. Compression results leave this routine
            ' unscaled.
            If IsTension = True Then
                'CONVERT TO MM
                GeometryHelpers.Array_Multiply(pileResults.PYresponse(UID).y, BinaryResources.GetDouble(3))

                Dim res As Integer = pileResults.PYresponse(UID).y.GetUpperBound(0)
                ' A final point with y exactly zero is dropped from both arrays, so P and y keep
                ' the same length.
                If pileResults.PYresponse(UID).y(res) = 0.0# Then
                    ReDim Preserve pileResults.PYresponse(UID).y(res - 1)
                    ReDim Preserve pileResults.PYresponse(UID).P(res - 1)
                End If
            End If


        End Sub

        ''' <summary>
        ''' Builds the load-settlement curve for a pile whose structural response is nonlinear. It
        ''' takes a tip response and per-segment shaft friction curves, built the same way as in the
        ''' plate mode. Instead of section stiffness terms, it hands the stress points' structural
        ''' curve PYpileSTR to the iteration. GeneralType 2 uses its own mobilization flag for the
        ''' tip and the y input. It is also routed to the plate-base iteration that has no shaft.
        ''' </summary>
        Public Sub PerformSettlementAnalysis_NonLinearPileSection(ByRef UID As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef gwt As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef pySoilprofiles As List(Of EarthPressure.SoilLayer2), ByRef IsTension As Boolean, ByRef pile As MOD_Helical.Helical_Pile, ByRef Settlement As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults)
            Dim QQ_BASE As Double = pile.Z - (pile.Lfree + pile.Lfix) * Math.Sin(pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim PP_Point As Double = pile.X - (pile.Lfree + pile.Lfix) * Math.Cos(pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Math.Cos(GeometryHelpers.ToRadians(pile.AnglePlan))
            Dim RR_BASE As Double = pile.Y - (pile.Lfree + pile.Lfix) * Math.Cos(GeometryHelpers.ToRadians(pile.Angle)) * Math.Sin(GeometryHelpers.ToRadians(pile.AnglePlan))
            Dim P() As MOD_HelicalPileResults.PYresponse
            Dim k, CountNowDebugger As Integer
            Dim PitemY As Double
            Dim TotalStressPointAlongPile As Integer
            Dim FirstMObilizationFlag As Integer = BinaryResources.GetInt(21)
            Dim punchFirstMObilizationFlag As Integer = BinaryResources.GetInt(21)
            ' GeneralType 2 uses a different stored mobilization flag for the tip and the y grid.
            ' Shaft segments keep the default flag.
            If pile.GeneralType = 2 Then punchFirstMObilizationFlag = BinaryResources.GetInt(41)
            Dim PP, PatY As Double
            Dim PER As Double
            Dim POS() As MOD_HelicalPileResults.PYresponse
            ' Fixed at 0, so P holds only the tip response.
            Dim lastElementFEM As Integer = 0
            Dim oUnitResponse As Double = pileResults.MyTipPlate.CAPGEOULT(UID)
            Dim uPEy As Double = pileResults.MyTipPlate.Ah
            Dim pEy As Double = pileResults.MyTipPlate.D
            Dim strainSoftening_EXP As Double = Settlement.Settlement_Shaft_EXP
            Dim Strain_Softening_ResidualAlaRandolfMurphy As Double = Settlement.Settlement_Shaft_RM
            Dim NumBEctorDiameters As Integer = 3

            Dim PBeDisp As Double = 0.0#
            Dim TipBearing As Boolean = False
            Dim TipDisturbance As Double = 1.0#
            Dim FF As Double
            Dim pExiounFunction As Double
            Dim Hs() As Double
            ' In tension the capacity and the peu value come from plate 0, while the curve below
            ' is still built against MyTipPlate.
            If IsTension = True Then
                oUnitResponse = pileResults.MyPlates(0).CAPGEOULT_TENS(UID)
                uPEy = pile.MyPlates(0).peu
            Else
                TipBearing = True
                PBeDisp = pileResults.MyTipPlate.ReturnNetPastPressure(UID)
                If Settlement.ConsiderDisturbanceEffects = True Then
                    If CodeTables.PileHandler IsNot Nothing Then
                        TipDisturbance = CodeTables.PileHandler.Return_Installation_Distrurbance_EL(0)
                    End If
                End If
                If Settlement.ConsiderCustomTipResponse = True Then
                    TipDisturbance = Settlement.mTipElasticResponse
                End If
            End If

            ReDim P(lastElementFEM)


            ' The tip factor is fixed at 1.0 here, with no soil-type adjustment.
            Call PassPtoPYresponse(P(0), oUnitResponse, punchFirstMObilizationFlag, BinaryResources.GetDouble(478), TipBearing, PBeDisp, 1.0#)
            Call SetPYresponse_Plate(UID, P(0), pileResults.MyTipPlate, oUnitResponse, uPEy, TipDisturbance, Settlement, NumBEctorDiameters, True, TipBearing, PBeDisp, pile)
            GeometryHelpers.Array_Copy(P(0).P, pileResults.MyTipPlate.MyPY(UID).P, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(P(0).y, pileResults.MyTipPlate.MyPY(UID).y, BinaryResources.GetDouble(3))

            'SET ALSO THE SHAFT FRICTION MOBILIZATION
            TotalStressPointAlongPile = pileResults.StressPoints(UID).Z.GetUpperBound(0)
            ReDim POS(TotalStressPointAlongPile - 1)
            CountNowDebugger = -1

            FF = 0.0#
            For k = TotalStressPointAlongPile To 1 Step -1
                CountNowDebugger += 1
                PP = 0.0#
                PatY = 0.0#
                ' Each segment perimeter combines the stored perimeters at its two stress points,
                ' as in the plate mode.
                PER = BinaryResources.GetDouble(17) * (pileResults.StressPoints(UID).PER(k - 1) + pileResults.StressPoints(UID).PER(k))
                PP = IntegrateStressPointsShaftFriction(pileResults.StressPoints(UID), k - 1, k, PER, PatY)
                FF = FF + PP
                Call PassPtoPYresponse(POS(CountNowDebugger) _
                , PP, FirstMObilizationFlag, BinaryResources.GetDouble(478), False, 0.0#, 1.0#)

                PitemY = EarthPressure.SoilModel_ReturnE(pileResults.StressPoints(UID).SL(k), pileResults.StressPoints(UID).SVeff(k - 1), True) / 2.0# * (1.0# + pileResults.StressPoints(UID).SL(k).PoissonRatio)

                ' Segments with positive capacity use the larger of the shaft and fin diameters at
                ' point k.
                If PP > 0.0# Then
                    Dim qz As Double = pileResults.StressPoints(UID).D_Shaft(k)
                    qz = Math.Max(qz, pileResults.StressPoints(UID).D_FINS(k))
                    Dim grPerRatio As Double = qz
                    Call SetPYresponse_ShaftFriction(POS(CountNowDebugger), PitemY, PER, grPerRatio, NumBEctorDiameters, PP, PatY, designSection.ProjectInfo, pEy, strainSoftening_EXP, Strain_Softening_ResidualAlaRandolfMurphy,
                        pileResults.StressPoints(UID).SL(k).Model, pileResults.StressPoints(UID).SL(k).UseStrainSoftening, pileResults.StressPoints(UID).SL(k), grPerRatio, Settlement, pile)
                End If
                POS(CountNowDebugger).POS = Math.Sqrt((pileResults.StressPoints(UID).X(k - 1) - PP_Point) ^ 2 + (pileResults.StressPoints(UID).Z(k - 1) - QQ_BASE) ^ 2 + (pileResults.StressPoints(UID).Y(k - 1) - RR_BASE) ^ 2)
            Next k

            ' The only call that receives tofRef runs when GeneralType is not 2, so it always gets
            ' True.
            Dim tofRef As Boolean = True
            If pile.GeneralType = 2 Then tofRef = False

            ' The y input uses the same flag as the tip, so GeneralType 2 piles get a grid that
            ' matches their tip curve.
            SetYinputForPYresponse(P, POS, punchFirstMObilizationFlag, Hs)
            ' GeneralType 2 uses the plate-base iteration without shaft. All other types use the
            ' nonlinear-section iteration. Both read the structural curve PYpileSTR.
            If Not pile.GeneralType = 2 Then
                IterateSettlementsDetailedMethod_NLstrSECTION(tofRef, pileResults.PYresponse(UID), P, POS, pileResults.StressPoints(UID).PYpileSTR, pExiounFunction, Hs, False, BinaryResources.GetInt(71))
            Else
                IterateSettlementsPlateBaseNoShaft_NLstrSECTION(pileResults.PYresponse(UID), P, POS, pileResults.StressPoints(UID).PYpileSTR, pExiounFunction, Hs, False, BinaryResources.GetInt(71))
            End If
        End Sub

    End Class

End Module
