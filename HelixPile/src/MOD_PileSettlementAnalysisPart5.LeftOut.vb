' Sets axial structural capacities of a pile for one stage and writes each step to a report
' builder, then turns wave and flood pressures into lateral loads along the pile. Two capacity
' routines fill the same per-stage result arrays (PultSTR, PallSTR and their tension twins). The
' first picks its allowable factor from a building code when HA.PileSTRcode is zero or more, and
' from stage or general factors otherwise; the second does the same from the helical shaft's yield
' and ultimate strengths. The wave and flood routines add pressures to each stage's StressPoints,
' which GenerateWaveTrapLoadForLateralAnalysis later reads to build trapezoidal load segments, so
' pressures must be in place before that call. For pile caps, a pile standing in the downstream
' wake of another pile gets no clear flow distance.
Imports System.Collections.Generic
Imports HelixPile.MOD_PileCapResults
Imports HelixPile.MOD_SoilCodes

Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator


        ''' <summary>
        ''' Fills RES.PultSTR/PallSTR and their tension values for stage MyN using the pile
        ''' structural code routines. The compression values follow the sign of the stage axial
        ''' force, while the tension values are always requested with sign -1.
        ''' </summary>
        Public Sub SetAxialStructuralCapacity_NH(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer,
                                                 ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                                 ByRef SP As MOD_Helical.Helical_Pile, ByRef RES As MOD_HelicalPileResults.HelicalPileResults)

            Dim myT As Integer = 1
            ' A negative axial force Fx flips the sign passed to the capacity routines. Zero or
            ' positive Fx keeps myT at 1.
            If RES.Fx(MyN) < 0 Then myT = -1

            ' The ultimate capacity uses the ULT steel code index and timber code entry 1. The
            ' allowable branch further down uses DS.SteelCodeIndex and the timber entry at
            ' DS.ConcCodeUlt instead.
            RES.PultSTR(MyN) = AxialCapacityWithPileSTRcode_NH_ULT(SP, myT, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex), SteelCodes.CodeRecords(DS.MySupportSteelCodeULT), DS.ProjectInfo, TimberCodes(1))
            RES.PultSTRtension(MyN) = AxialCapacityWithPileSTRcode_NH_ULT(SP, -1, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex), SteelCodes.CodeRecords(DS.MySupportSteelCodeULT), DS.ProjectInfo, TimberCodes(1))


            ' Only report text is added here. The capacities are still computed and stored below
            ' whatever this flag is.
            If HA.UseMobAxialForSTRcheckAxial Then
                MyXL.Add_SimpleText("Preliminary structural pile capacities will be calculated next:")
                MyXL.Add_SimpleText("Final structural capacities and stress checks to be determined from mobilized axial forces along pile at end.")
            End If

            ' A non-negative PileSTRcode selects a building code standard from BuildingCodeTables.
            ' A negative value falls to the factor-of-safety branch.
            If HA.PileSTRcode >= 0 Then

                MyXL.Add_SimpleText("Allowable stress factor selected according to building code: " & BuildingCodeTables.Standards(HA.PileSTRcode).CodeName)

                ' The building code routine also gets the report builder and RES, so it can write
                ' its own working. Only the compression value is echoed in a P line afterwards.
                RES.PallSTR(MyN) = AxialCapacityWithPileSTRcode_NH(SP, MyN, myT, BuildingCodeTables.Standards(HA.PileSTRcode), DS.ProjectInfo, MyXL, False, RES, HA)
                MyXL.Add_SimpleEqual("P", "DES.CAP.STR.1", CStr(Math.Round(RES.PallSTR(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF)), DS.ProjectInfo.UnitF)
                RES.PallSTRtension(MyN) = AxialCapacityWithPileSTRcode_NH(SP, MyN, -1, BuildingCodeTables.Standards(HA.PileSTRcode), DS.ProjectInfo, MyXL, False, RES, HA)
            Else
                ' STRcodeMethod = 0
                Dim myFS As Double = 1.0#
                ' The base factor is the inverse of the general allowable ratio, e.g. AllSTR = 0.6
                ' gives myFS = 1/0.6 ≈ 1.667, and myVal below returns to 0.6.
                myFS = 1.0# / HA.MyTB.AllSTR
                ' A user tieback factor replaces the base factor, also inverted, but only when the
                ' wall factor is not in use.
                If (DS.Stages(MyN).Use_UserTiebackSTRFS And DS.Stages(MyN).UseWallFS = False) Then
                    myFS = 1.0# / DS.Stages(MyN).FS_TiebackSTR
                    MyXL.Add_SimpleEqual("Safety factor for structural design FS", "STR", CStr(Math.Round(myFS, 3)), " with ultimate codes, based on " & GREEK_ALPHA & "= " & CStr(Math.Round(DS.Stages(MyN).FS_TiebackSTR, 3)))
                End If
                ' The wall factor is checked last, so it overrides the tieback factor. It is taken
                ' as-is rather than inverted.
                If DS.Stages(MyN).UseWallFS Then
                    myFS = DS.Stages(MyN).FS_STR_Wall
                    MyXL.Add_SimpleEqual("Safety factor for structural design FS", "STR", CStr(Math.Round(myFS, 3)), " used with ultimate codes only")
                End If
                Dim myVal As Double = 1.0# / myFS

                ' The design routine receives myFS itself, while the report line below shows its
                ' inverse.
                RES.PallSTR(MyN) = AxialCapacityWithPileSTRcode_NH_DES(SP, myT, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex), SteelCodes.CodeRecords(DS.SteelCodeIndex), DS.ProjectInfo, TimberCodes(DS.ConcCodeUlt), True, myFS)
                ' This reports myVal, which is the inverse of the myFS actually used, including
                ' a stage override.
                MyXL.Add_SimpleEqual(GREEK_ALPHA, "DES.STR", CStr(Math.Round(myVal, 3)), " design stress factor for structural section.")
                ' The tension allowable is computed with the same factor, with the sign forced to
                ' -1.
                RES.PallSTRtension(MyN) = AxialCapacityWithPileSTRcode_NH_DES(SP, -1, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex), SteelCodes.CodeRecords(DS.SteelCodeIndex), DS.ProjectInfo, TimberCodes(DS.ConcCodeUlt), True, myFS)
            End If

        End Sub

        ''' <summary>
        ''' Sets the helical shaft's structural capacity for stage MyN from the anchor record
        ''' HP(SP.Index). Unlike the routine above, tension and compression values come out equal.
        ''' </summary>
        Public Sub SetAxialStructuralCapacity_Helical(ByRef DS As SummaryTableBuilder.DesignSection,
                                                      ByRef SP As MOD_Helical.Helical_Pile, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                                      ByRef MyN As Integer, ByRef HP() As MOD_Helical.Helical_Anchor, ByRef MyXL As FormulaFormatting.FractionBuilder,
                                                      ByRef RES As MOD_HelicalPileResults.HelicalPileResults)

            '******************************************************************************************************************************************
            '             AXIAL STRUCTURAL CAPACITY OF HELICAL SHAFT

            Dim myVal As Double
            ' Here myVal is the design stress factor alpha itself, not a factor of safety. It
            ' comes from the building code's ReturnDesignAlpha when a code is selected.
            If HA.PileSTRcode >= 0 Then
                MyXL.Add_SimpleText("Allowable stress factor selected according to building code: " & BuildingCodeTables.Standards(HA.PileSTRcode).CodeName)
                ' Alpha is computed from the anchor's yield stress Fy and diameter Dp. The
                ' arguments 1 and 2 are passed through as they stand.
                myVal = BuildingCodeTables.Standards(HA.PileSTRcode).ReturnDesignAlpha(1, DS.ProjectInfo, HP(SP.Index).Fy, SP, HP(SP.Index).Dp, 2, False, "f", "y", MyXL)
            Else
                ' STRcodeMethod = 0
                myVal = HA.MyTB.AllSTR
                ' In this routine the tieback value is used directly as alpha, with no inversion
                ' and no wall-factor check.
                If DS.Stages(MyN).Use_UserTiebackSTRFS Then
                    myVal = DS.Stages(MyN).FS_TiebackSTR
                End If
            End If

            MyXL.Add_SimpleEqual(GREEK_ALPHA, "DES.STR", CStr(Math.Round(myVal, 3)), " design stress factor for structural section.")

            MyXL.Add_SimpleEqual("Q", "y.Shaft", CStr(Math.Round(HP(SP.Index).Qshaft, MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF & ", shaft yield strength (without buckling)")
            MyXL.Add_SimpleEqual("Q", "ULT.Shaft", CStr(Math.Round(HP(SP.Index).QuT, MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF & ", shaft ultimate strength (without buckling)")

            ' The ultimate structural value stored is the shaft yield strength Qshaft, not QuT.
            RES.PultSTR(MyN) = HP(SP.Index).Qshaft
            ' The allowable is the smaller of yield times alpha and ultimate times alpha times
            ' 0.5/0.6 (about 0.833). Example: Qshaft = 100, QuT = 130, alpha = 0.6 gives 60 and
            ' 65, so 60 is stored.
            RES.PallSTR(MyN) = Math.Min(HP(SP.Index).Qshaft * myVal, HP(SP.Index).QuT * myVal * 0.5 / 0.6)

            ' These two report lines repeat the two candidates from the Min above. The rounding
            ' uses the project's RoundF digits.
            MyXL.Add_TwoParameterMultiply("P", "DES.CAP.STR.1", "Q", "y.Shaft", GREEK_ALPHA, "DES.STR", CStr(Math.Round(HP(SP.Index).Qshaft * myVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            MyXL.Add_TwoParameterMultiply("P", "DES.CAP.STR.2", "Q", "ULT.Shaft", "0.833 " & GREEK_ALPHA, "DES.STR", CStr(Math.Round(HP(SP.Index).QuT * myVal * 0.5 / 0.6, MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " (0.833 =5/6 approximate adjustment)")

            MyXL.Add_TwoParameterMinComma("P", "DES.CAP.STR", "P", "DES.CAP.STR.1", "P", "DES.CAP.STR.2", CStr(Math.Round(RES.PallSTR(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

            ' The corrosion check runs after PallSTR is set and before the tension copies are
            ' taken.
            If HA.ExamineDesignLife Then
                CalculateCapacityDueToCorrosion(MyN, HP(SP.Index), MyXL, RES)
            End If

            ' The tension values are copied last, so anything the corrosion step writes into
            ' PultSTR or PallSTR carries into them.
            RES.PultSTRtension(MyN) = RES.PultSTR(MyN)
            RES.PallSTRtension(MyN) = RES.PallSTR(MyN)

        End Sub


        ''' <summary>
        ''' Runs the wave and flood pressure calculations for every active stage of a single pile,
        ''' from stage 0 up to and including GetNumberOfStages. The results are written into RES and
        ''' its per-stage report.
        ''' </summary>
        Public Sub CalculateWaveAndFlowPressuresForAllStagesSinglePile(ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As MOD_Helical.Helical_Pile, ByRef RES As MOD_HelicalPileResults.HelicalPileResults)

            For MyN = 0 To DS.GetNumberOfStages
                ' Inactive stages are skipped entirely, so their stress points receive no wave or
                ' flood pressure.
                If SP.IsActive(MyN) = True Then
                    'Calculate and pass WAVES
                    If DS.Stages(MyN).WaveSettings.DesignMethod > 0 Then
                        ' Both conditions must hold: a wave design method above zero and a stage
                        ' not set to ignore wave loads.
                        If DS.Stages(MyN).GeneralInfo.LateralAssume.IgnoreWaveLoads = False Then 'If this pile is not flagged as not loaded by waves...
                            ' The wave calculation fills myWres. It is called with thrust checking
                            ' off and a load factor of 1.0.
                            Dim myWres As New DeformationPlotHelpers.PileRecord()
                            Dim isCheckingThrust As Boolean = False
                            Dim myUS As New SoilCodeDefaults.SoilCodeSet
                            DS.Return_TempUserCode(MyN, myUS)
                            Dim MyCloadQ As Double = 1.0#
                            Dim FlowActive As Boolean = False
                            Dim myFlowANG As Double = 0.0#
                            DS.Stages(MyN).WaveSettings.CalculateWavePressures(MyN, DS, SP, RES.MyXML(MyN),
                                myWres, isCheckingThrust, myUS,
                                FlowActive, MyCloadQ)
                            ' A zero Radius in the wave record means nothing is transferred.
                            ' myFlowANG stays 0.0, so in the transfer cos is 1 and sin is 0 and
                            ' only the X component grows.
                            If myWres.Radius <> 0 Then
                                Call PassWaveResultsToHelicalPileResults(MyN, RES, myWres, myFlowANG)
                            End If
                        End If
                    End If
                    'Calculate and pass FLOOD 
                    If DS.Stages(MyN).FloodSettings.CalculationMode > 0 Then
                        ' Flood runs independently of the wave branch, so a stage can receive
                        ' both.
                        Dim myUS As New SoilCodeDefaults.SoilCodeSet
                        DS.Return_TempUserCode(MyN, myUS)
                        Dim MyCloadQ As Double = 1.0#
                        Dim FlowActive As Boolean = False
                        Dim myFlowANG As Double = 0.0#
                        Dim Vflow As Double = 0.0#
                        ' PILEx stays 0.0 because a single pile has no neighbours to measure a
                        ' clear distance to. The flood routine uses only the first soil code case.
                        Dim PILEx As Double = 0.0#
                        DebrisLoadModule.Context.CalculateFloodPressuresOnPileElement(DS, MyN, SP, SP.X, SP.Y, ToRadians(SP.AnglePlan), RES, myUS.Cases(0),
                                        FlowActive, MyCloadQ, False, False, RES.MyXML(MyN),
                                       Vflow, myFlowANG, PILEx, BinaryResources.GetDouble(8))
                    End If
                End If
            Next

        End Sub

        '*************************************************************************************************************************
        '      PILE CAP FLOW CALCULATIONS
        Public Sub CalculateFlowPressuresPileCapAllPiles(ByRef MyN As Integer,
                                                         ByRef DS As SummaryTableBuilder.DesignSection, ByRef F As FootingModule.Footing, ByRef FlowAngleRAD As Double, ByRef IgnorePiles As Boolean)


            ' Calculation mode 0 means no flood for this stage. Neither piles nor side walls are
            ' processed.
            If DS.Stages(MyN).FloodSettings.CalculationMode = 0 Then Exit Sub

            ' IgnorePiles skips only the per-pile loop; side walls are still handled below.
            If Not IgnorePiles Then
                For ii As Integer = 0 To F.Piles.Count - 1
                    ' The loop index ii is passed as the pile's own position, so the shelter test
                    ' can skip comparing the pile with itself.
                    CalculateFlowPressuresPileCapSinglePile(MyN, DS, F.Piles(ii).Element.MyPile, F.Piles(ii).Element.MyRes, F, FlowAngleRAD, ii)
                Next
            End If

            If F.UseSideWalls Then
                Dim TempUserCode As New SoilCodeDefaults.SoilCodeSet
                DS.Return_TempUserCode(MyN, TempUserCode)
                Dim myCLQload As Double = 1.0#
                Dim isFLOWcheckingThrust As Boolean = False
                ' Side walls get their own flow calculation with a fresh soil code set, thrust
                ' checking off and a load factor of 1.0.
                SoilSpringSetup.MseCalculator.FlowCalculationsFooringSideWalls(MyN, F, DS, TempUserCode, isFLOWcheckingThrust, myCLQload)
            End If

        End Sub
        ''' <summary>
        ''' Applies flood pressures to one pile of a cap. The clear flow distance depends on where
        ''' the pile stands relative to the other piles in F.Piles.
        ''' </summary>
        Public Sub CalculateFlowPressuresPileCapSinglePile(ByRef MyN As Integer,
                                                           ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As MOD_Helical.Helical_Pile,
                                                           ByRef RES As MOD_HelicalPileResults.HelicalPileResults, ByRef F As FootingModule.Footing,
                                                           ByRef FlowAngleRAD As Double, ByRef iSP As Integer)

            'Check for flow
            If DS.Stages(MyN).FloodSettings.CalculationMode > 0 Then

                Dim TempUserCode As New SoilCodeDefaults.SoilCodeSet
                DS.Return_TempUserCode(MyN, TempUserCode)
                Dim myCLQload As Double = 1.0#
                Dim isFLOWcheckingThrust As Boolean = False
                Dim myFlowANG As Double = FlowAngleRAD
                Dim Vflow As Double = 0.0#
                Dim PILEx As Double = 0.0#

                ' A pile in another pile's wake keeps PILEx = 0.0. Only piles in open flow get a
                ' measured clear distance.
                If PileIsInFlowZoneOfAnotherPile(SP, iSP, F.Piles, FlowAngleRAD, DS.ProjectInfo) = False Then
                    PILEx = ClearDistanceBetweenPilesForWaterFlow(SP, iSP, F.Piles, DS.ProjectInfo, FlowAngleRAD)
                End If

                ' FlowAngleRAD is copied into myFlowANG before the call, so anything the flood
                ' routine writes back to myFlowANG does not reach the caller's angle.
                DebrisLoadModule.Context.CalculateFloodPressuresOnPileElement(DS, MyN, SP, SP.X, SP.Y, ToRadians(SP.AnglePlan), RES, TempUserCode.Cases(0),
                                                                    isFLOWcheckingThrust, myCLQload, False, False, RES.MyXML(MyN),
                                                                    Vflow, myFlowANG, PILEx, BinaryResources.GetDouble(8))
            End If

        End Sub
        ''' <summary>
        ''' Returns True as soon as SP's plan point falls inside the wake region of any other pile
        ''' in L; otherwise it returns False. angShapeDEG sets how fast that region widens.
        ''' </summary>
        Public Function PileIsInFlowZoneOfAnotherPile(ByRef SP As MOD_Helical.Helical_Pile, ByRef iSP As Integer, ByRef L As List(Of FootingModule.FootingPile), ByRef AngFlowRad As Double,
                                                      ByRef MyI As ProjectInfoHelper.ProjectInfo2, Optional ByRef angShapeDEG As Double = 30.0#) As Boolean

            'The angle is defined positive starting from -Y positive direction, clockwise
            'Therefore, also in CAD coordinate plane the same normal angle is applied, 
            'but positive angle measured counter-clock wise against positive direction of X. 

            For ii As Integer = 0 To L.Count - 1
                If Not ii = iSP Then 'Check flow form all other piles to this one
                    ' The wake is a trapezoid starting at the upstream pile's centre. It runs H
                    ' diameters along local X, with half-width D/2 at the pile widening to D/2 +
                    ' H·D·tan(angShapeDEG).
                    Dim aX(3) As Double, aY(3) As Double 'Coordinates of the four points

                    ' Each region is sized from the other pile's diameter, not SP's.
                    Dim D As Double = L(ii).Element.MyPile.GetDiameterBasic(0, MyI)
                    Dim H As Double = 30.0#
                    aX(0) = 0.0#
                    aX(1) = H * D
                    aX(2) = aX(1)
                    aX(3) = aX(0)

                    aY(0) = D / 2
                    ' Example: D = 0.5 and the default 30 degrees give aX(1) = 15 and aY(1) = 0.25
                    ' + 15·tan30° ≈ 8.91.
                    aY(1) = aY(0) + H * D * Math.Tan(ToRadians(angShapeDEG))
                    aY(2) = -aY(1)
                    aY(3) = -aY(0)

                    Dim MiX As Double
                    Dim MiY As Double
                    ' The trapezoid is rotated about the origin before it is moved, so the
                    ' rotation happens around the upstream pile's centre. A zero angle skips the
                    ' rotation.
                    If Not AngFlowRad = 0.0# Then
                        MiX = 0.0#
                        MiY = 0.0#
                        GeometryHelpers.Rotate_CoordinatesMult(aX, aY, MiX, MiY, AngFlowRad)
                    End If
                    MiX = L(ii).Element.X
                    MiY = CDbl(L(ii).Element.Y)
                    GeometryHelpers.Move_Coordinates(aX, aY, MiX, MiY)

                    ' Only SP's centre point is tested, not its diameter.
                    If PointInPolygon(aX, aY, SP.X, SP.Y) Then Return True

                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Adds the wave pressure to every stress node of stage MyN in two depth bands that meet at
        ''' WAVERES.Spacing. It adds with +=, so calling it twice doubles the load.
        ''' </summary>
        Public Sub PassWaveResultsToHelicalPileResults(ByRef MyN As Integer, ByRef WRES As MOD_HelicalPileResults.HelicalPileResults, ByRef WAVERES As DeformationPlotHelpers.PileRecord, ByRef LoadDirectionRadX As Double)

            For ii = 0 To WRES.StressPoints(MyN).uWaveX.GetUpperBound(0)

                ' First band: from Spacing to Depth inclusive. The interpolation gets the band
                ' ends (Spacing, Radius) and (Depth, 0), and a node exactly at Spacing falls here.
                If WRES.StressPoints(MyN).Z(ii) <= WAVERES.Depth And WRES.StressPoints(MyN).Z(ii) >= WAVERES.Spacing Then
                    Dim myP As Double = Find_VALinBetweenX(WRES.StressPoints(MyN).Z(ii), WAVERES.Spacing, WAVERES.Radius, WAVERES.Depth, 0)
                    ' Pressure times the node's tributary width in each direction gives the line
                    ' load, split by cos/sin of the load direction.
                    WRES.StressPoints(MyN).uWaveX(ii) += WRES.StressPoints(MyN).xWidth(ii) * myP * Math.Cos(LoadDirectionRadX)
                    WRES.StressPoints(MyN).uWaveY(ii) += WRES.StressPoints(MyN).yWidth(ii) * myP * Math.Sin(LoadDirectionRadX)
                ElseIf WRES.StressPoints(MyN).Z(ii) < WAVERES.Spacing And WRES.StressPoints(MyN).Z(ii) >= WAVERES.Height Then
                    Dim myP As Double = Find_VALinBetweenX(WRES.StressPoints(MyN).Z(ii), WAVERES.Height, WAVERES.Thickness, WAVERES.Spacing, WAVERES.Radius)
                    WRES.StressPoints(MyN).uWaveX(ii) += WRES.StressPoints(MyN).xWidth(ii) * myP * Math.Cos(LoadDirectionRadX)
                    WRES.StressPoints(MyN).uWaveY(ii) += WRES.StressPoints(MyN).yWidth(ii) * myP * Math.Sin(LoadDirectionRadX)
                End If

            Next

        End Sub

        ''' <summary>
        ''' Like the routine above, but it first clears the wave loads and then stops at the first
        ''' node, in array order, whose effective vertical stress is positive. Only nodes before
        ''' that node can carry wave load.
        ''' </summary>
        Public Sub PassWaveResultsToHelicalPileResultsStopAtVerticalStressGreaterThanZero(ByRef MyN As Integer, ByRef WRES As MOD_HelicalPileResults.HelicalPileResults,
                                                                                          ByRef WAVERES As DeformationPlotHelpers.PileRecord, ByRef LoadDirectionRadX As Double,
                                                                                          UseMaxElevation As Boolean, ByRef MaxEL As Double)

            Dim iUp As Integer = WRES.StressPoints(MyN).uWaveX.GetUpperBound(0)

            ' Clearing first makes this routine replace earlier wave values instead of adding to
            ' them. It also leaves every node after the stopping node at zero.
            For iiResetToZero = 0 To iUp
                WRES.StressPoints(MyN).uWaveX(iiResetToZero) = 0
                WRES.StressPoints(MyN).uWaveY(iiResetToZero) = 0
            Next

            If Not UseMaxElevation Then

                For ii As Integer = 0 To iUp

                    ' Reaching a node with positive effective stress zeroes that node and leaves
                    ' the routine. The rest of the loop, and the elevation branch, never run for
                    ' later nodes.
                    If WRES.StressPoints(MyN).SVeff(ii) > 0 Then
                        WRES.StressPoints(MyN).uWaveX(ii) = 0
                        WRES.StressPoints(MyN).uWaveY(ii) = 0
                        Exit Sub
                    End If

                    If WRES.StressPoints(MyN).Z(ii) <= WAVERES.Depth And WRES.StressPoints(MyN).Z(ii) >= WAVERES.Spacing Then
                        Dim myP As Double = Find_VALinBetweenX(WRES.StressPoints(MyN).Z(ii), WAVERES.Spacing, WAVERES.Radius, WAVERES.Depth, 0)
                        WRES.StressPoints(MyN).uWaveX(ii) += WRES.StressPoints(MyN).xWidth(ii) * myP * Math.Cos(LoadDirectionRadX)
                        WRES.StressPoints(MyN).uWaveY(ii) += WRES.StressPoints(MyN).yWidth(ii) * myP * Math.Sin(LoadDirectionRadX)
                    ElseIf WRES.StressPoints(MyN).Z(ii) < WAVERES.Spacing And WRES.StressPoints(MyN).Z(ii) >= WAVERES.Height Then
                        Dim myP As Double = Find_VALinBetweenX(WRES.StressPoints(MyN).Z(ii), WAVERES.Height, WAVERES.Thickness, WAVERES.Spacing, WAVERES.Radius)
                        WRES.StressPoints(MyN).uWaveX(ii) += WRES.StressPoints(MyN).xWidth(ii) * myP * Math.Cos(LoadDirectionRadX)
                        WRES.StressPoints(MyN).uWaveY(ii) += WRES.StressPoints(MyN).yWidth(ii) * myP * Math.Sin(LoadDirectionRadX)
                    End If

                Next

            Else

                For ii As Integer = 0 To iUp

                    If WRES.StressPoints(MyN).SVeff(ii) > 0 Then
                        WRES.StressPoints(MyN).uWaveX(ii) = 0
                        WRES.StressPoints(MyN).uWaveY(ii) = 0
                        Exit Sub
                    End If

                    ' With UseMaxElevation, a node must also have Z at or below MaxEL before the
                    ' two depth bands are tested.
                    If WRES.StressPoints(MyN).Z(ii) <= MaxEL Then
                        'Pass!
                        If WRES.StressPoints(MyN).Z(ii) <= WAVERES.Depth And WRES.StressPoints(MyN).Z(ii) >= WAVERES.Spacing Then
                            Dim myP As Double = Find_VALinBetweenX(WRES.StressPoints(MyN).Z(ii), WAVERES.Spacing, WAVERES.Radius, WAVERES.Depth, 0)
                            WRES.StressPoints(MyN).uWaveX(ii) += WRES.StressPoints(MyN).xWidth(ii) * myP * Math.Cos(LoadDirectionRadX)
                            WRES.StressPoints(MyN).uWaveY(ii) += WRES.StressPoints(MyN).yWidth(ii) * myP * Math.Sin(LoadDirectionRadX)
                        ElseIf WRES.StressPoints(MyN).Z(ii) < WAVERES.Spacing And WRES.StressPoints(MyN).Z(ii) >= WAVERES.Height Then
                            Dim myP As Double = Find_VALinBetweenX(WRES.StressPoints(MyN).Z(ii), WAVERES.Height, WAVERES.Thickness, WAVERES.Spacing, WAVERES.Radius)
                            WRES.StressPoints(MyN).uWaveX(ii) += WRES.StressPoints(MyN).xWidth(ii) * myP * Math.Cos(LoadDirectionRadX)
                            WRES.StressPoints(MyN).uWaveY(ii) += WRES.StressPoints(MyN).yWidth(ii) * myP * Math.Sin(LoadDirectionRadX)
                        End If
                    End If

                Next

            End If

        End Sub

        '*********************************************************************************************************
        Public Shared Function GenerateWaveTrapLoadForLateralAnalysis(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef SP As MOD_Helical.Helical_Pile,
                                                         ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer) As SummaryTableBuilder.LoadCalculator

            ' An inactive stage returns a calculator with no segments.
            Dim Ftrap As New SummaryTableBuilder.LoadCalculator
            If SP.IsActive(MyN) = False Then Return Ftrap

            ' The loop starts at 1 because each trapezoid spans node ii-1 to node ii. A segment is
            ' emitted when node ii-1 or node ii carries a wave or flow value.
            For ii As Integer = 1 To STRP.uWaveX.GetUpperBound(0)
                Dim myTLoad As New Loads.StagedLoad
                myTLoad.Type = PileAnalysisModule4.ES_DistributedLoadType.trapezoidal
                myTLoad.ResetStages(DS.GetNumberOfStages)
                ' A node with a nonzero value makes both the segment ending at it and the segment
                ' starting from it. Example: uWaveX(3) = 1.5 with neighbours at zero gives
                ' segments 3 and 4.
                If STRP.uWaveX(ii) <> 0 Or STRP.uWaveY(ii) <> 0 Or STRP.uFlowX(ii) <> 0 Or STRP.uFlowY(ii) <> 0 Or
                   STRP.uWaveX(ii - 1) <> 0 Or STRP.uWaveY(ii - 1) <> 0 Or STRP.uFlowX(ii - 1) <> 0 Or STRP.uFlowY(ii - 1) <> 0 Then
                    ' Each segment is active only in stage MyN. ResetStages above sizes the
                    ' per-stage arrays before these entries are set.
                    myTLoad.IsActive(MyN) = True
                    myTLoad.name = "Wave node " & CStr(ii)
                    myTLoad.IsSameAllStages = False
                    ' Start values come from node ii-1 and end values from node ii. Each is the
                    ' sum of wave and flow, so segments from flow alone are also named "Wave
                    ' node".
                    myTLoad.Qxs(MyN) = STRP.uWaveX(ii - 1) + STRP.uFlowX(ii - 1)
                    myTLoad.Qxf(MyN) = STRP.uWaveX(ii) + STRP.uFlowX(ii)
                    myTLoad.Qys(MyN) = STRP.uWaveY(ii - 1) + STRP.uFlowY(ii - 1)
                    myTLoad.Qyf(MyN) = STRP.uWaveY(ii) + STRP.uFlowY(ii)
                    ' Both ends are measured from node 0, so Li and Lf are positions along the
                    ' pile rather than a segment length.
                    Dim Li As Double = DistanceBetweenStressNodes(0, ii - 1, STRP)
                    Dim Lf As Double = DistanceBetweenStressNodes(0, ii, STRP)
                    ArraySetVal(myTLoad.Li, Li)
                    ArraySetVal(myTLoad.Lf, Lf)
                    Ftrap.Segments.Add(myTLoad)

                End If
            Next

            ' StageSegments receives the same load objects that are held in Segments.
            If Not Ftrap.Segments Is Nothing Then Ftrap.StageSegments.AddRange(Ftrap.Segments)
            ' The returned calculator holds one segment per loaded node interval. It can be empty
            ' when no node carries wave or flow load.
            Return Ftrap

        End Function

    End Class

End Module
