Option Strict Off
Option Explicit On

Imports System.Math

Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' Builds the settlement curve from whichever mechanism, cylinder or individual plates,
        ''' gives the smaller ultimate capacity. It then trims the curve, runs the acceptance tests
        ''' and, if enabled, sets design loads from settlement. The capacity kept here feeds the
        ''' acceptance tests.
        ''' </summary>
        Public Sub PerformSettlementAnalysisHelical(ByRef MyN As Integer, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef H As MOD_Helical.Helical_Anchor, ByVal optPerformTension As Boolean, ByRef HRES As MOD_HelicalPileResults.HelicalPileResults, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef HP As MOD_Helical.Helical_Pile, ByVal OptIncludeExternalRC As Boolean)
            'performs an analysis based on empirical relationships from Davisson 2012'

            'first checks to see which calculated capacity is smaller, cylinder method or the individual plates method'
            Dim MyUltimateCapacity As Double


            If optPerformTension = True Then
                ' A tie goes to the cylinder method because the test is <=. Tension compares the
                ' tension capacities, and compression at 33 compares the compression ones.
                If HRES.FXcylinderMethod_Tension_ULT(MyN) <= HRES.FXindividualPlateTension_ULT(MyN) Then
                    'Cylinder Method'
                    MyUltimateCapacity = HRES.FXcylinderMethod_Tension_ULT(MyN)
                    Call PerformSettlementAnalysis_CylinderDetailedModeTension(MyN, DS1, tempUserCode, MyB, MySoils, H, HP, HA, HRES, OptIncludeExternalRC)
                Else
                    'Plate Method'
                    MyUltimateCapacity = HRES.FXindividualPlateTension_ULT(MyN)
                    ' Plate mode is shared by tension and compression, so optPerformTension has to
                    ' be passed through.
                    Call PerformSettlementAnalysis_PlateMode(MyN, DS1, tempUserCode, MyB, MySoils, H, optPerformTension, HP, HA, HRES, OptIncludeExternalRC)
                End If
            Else

                If HRES.FXcylinderMethod_ULT(MyN) <= HRES.FXindividualPlate_ULT(MyN) Then
                    'Cylinder Method'
                    MyUltimateCapacity = HRES.FXcylinderMethod_ULT(MyN)
                    Call PerformSettlementAnalysis_CylinderDetailedMode(MyN, DS1, tempUserCode, MyB, MySoils, H, HP, HRES, HA, OptIncludeExternalRC)
                Else
                    'Plate Method'
                    MyUltimateCapacity = HRES.FXindividualPlate_ULT(MyN)
                    Call PerformSettlementAnalysis_PlateMode(MyN, DS1, tempUserCode, MyB, MySoils, H, optPerformTension, HP, HA, HRES, OptIncludeExternalRC)

                End If

            End If

            'set trim 1'
            SettlementPYtrim(HRES.PYresponse(MyN), DS1.ProjectInfo, HA.Settlement_Ymax)

            'sees if the pile has capacity based on performance criteria'
            If HP.IsHelical Then
                Call PerformAcceptanceTests(MyN, MyUltimateCapacity, H, DS1.ProjectInfo, PileSettlementCriteria, HA, DS1, HRES, HP)

            Else
                Call PerformAcceptanceTestsNH(MyN, MyUltimateCapacity, DS1.ProjectInfo, PileSettlementCriteria, HA, DS1, HP, HRES, optPerformTension)

            End If

            'set trim 2'
            If HA.DefineCapFromSettlement = True Then Call SetDesignLoads_PYresponseList(MyN, PileSettlementCriteria, HRES)

        End Sub

        ''' <summary>
        ''' Non-helical piles always use the individual plate capacity, so no cylinder branch is
        ''' chosen here. The capacity is capped after trim 1 at 1.25 times the last P on the trimmed
        ''' curve, which means the trim must run first.
        ''' </summary>
        Public Sub PerformSettlementAnalysisNH(ByRef MyN As Integer, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByVal optPerformTension As Boolean, ByRef HRES As MOD_HelicalPileResults.HelicalPileResults, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef HP As MOD_Helical.Helical_Pile)
            'performs an analysis based on empirical relationships from Davisson 2012'

            'first checks to see which calculated capacity is smaller, cylinder method or the individual plates method'
            Dim MyUltimateCapacity As Double

            'PI (individual plate) is used as we don't want to apply different safety factors as CP (cylinder) has for helical piles
            If optPerformTension = True Then
                MyUltimateCapacity = HRES.FXindividualPlateTension_ULT(MyN)
                'performs Plate Mode'
                Call PerformSettlementAnalysis_PlateModeNH(MyN, DS1, tempUserCode, MyB, MySoils, optPerformTension, HP, HA, HRES)
            Else
                MyUltimateCapacity = HRES.FXindividualPlate_ULT(MyN)

                'performs Plate Mode'
                Call PerformSettlementAnalysis_PlateModeNH(MyN, DS1, tempUserCode, MyB, MySoils, optPerformTension, HP, HA, HRES)
            End If

            'set trim 1'
            SettlementPYtrim(HRES.PYresponse(MyN), DS1.ProjectInfo, HA.Settlement_Ymax)

            'without considering results of plate mode, limit results by the accepted geotechnical safety factor
            MyUltimateCapacity = System.Math.Min(MyUltimateCapacity, 1.25 * HRES.PYresponse(MyN).P(HRES.PYresponse(MyN).P.GetUpperBound(0)))

            'sees if the pile has capacity based on performance criteria'
            Call PerformAcceptanceTestsNH(MyN, MyUltimateCapacity, DS1.ProjectInfo, PileSettlementCriteria, HA, DS1, HP, HRES, optPerformTension)


            'set trim 2'
            If HA.DefineCapFromSettlement = True Then Call SetDesignLoads_PYresponseList(MyN, PileSettlementCriteria, HRES)

        End Sub

        ''' <summary>
        ''' Compression cylinder mode. The lead plate and the tip plate act as one base. Shaft
        ''' segments are split at the uppermost plate into pile-perimeter friction and cylinder
        ''' friction, and everything is combined with the axial stiffness values.
        ''' </summary>
        Public Sub PerformSettlementAnalysis_CylinderDetailedMode(ByRef MyN As Integer, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef H As MOD_Helical.Helical_Anchor, ByRef HP As MOD_Helical.Helical_Pile, ByRef HRES As MOD_HelicalPileResults.HelicalPileResults, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByVal OptIncludeExternalRC As Boolean)
            'defines p-y behavior in helical piles in compression, based on cylinder method calculation'

            'set up terms for determing cylinders'
            Dim MyX As Double = (HP.Z - (HP.Lfree + HP.Lfix) * Sin(HP.Angle * PI / 180))
            ' The names do not follow the axes: MyX is built from HP.Z, MyY from HP.X and MyZ from
            ' HP.Y. Every POS formula pairs X with MyY, Z with MyX and Y with MyZ, so keep that
            ' pairing. With Angle = 90 and Lfree + Lfix = 10, MyX = HP.Z - 10, MyY = HP.X and MyZ
            ' = HP.Y.
            Dim MyY As Double = (HP.X - (HP.Lfree + HP.Lfix) * Cos(HP.Angle * PI / 180) * Cos(ToRadians(HP.AnglePlan)))
            Dim MyZ As Double = (HP.Y - (HP.Lfree + HP.Lfix) * Cos(HP.Angle * PI / 180) * Sin(ToRadians(HP.AnglePlan)))

            Dim PYinterp As Integer = 10

            ' At least one plate is required, because MyPlates(0) is read directly. With one plate
            ' Ymax is 0 and the position loop is skipped.
            Dim Ymax As Integer = HP.MyPlates.GetUpperBound(0)
            ' The tip plate capacity and area are added to the lead plate, so both act as a single
            ' base response.
            Dim Plate0ULT As Double = HRES.MyPlates(0).CAPGEOULT(MyN) + HRES.MyTipPlate.CAPGEOULT(MyN)
            Dim PlateSUM As Double = HRES.MyTipPlate.Ah + HRES.MyPlates(0).Ah
            Dim EXP As Double = HA.Settlement_Shaft_EXP
            Dim RM As Double = HA.Settlement_Shaft_RM
            Dim k_helical As Integer = 3


            'start with the tip '
            Dim MyPYPlates(Ymax) As MOD_HelicalPileResults.PYresponse

            Dim Pni As Double = HRES.MyPlates(0).ReturnNetPastPressure(MyN)
            ' i is still 0 when the lead-plate position is computed below, so that position comes
            ' from HP.MyPlates(0).
            Dim i As Integer
            Call PassPtoPYresponse(MyPYPlates(0), Plate0ULT, PYinterp, 0.99, True, Pni)


            ' The disturbance factor is fixed at 1.0 in compression. Only the tension path reads
            ' HA.ConsiderDisturbanceEffects.
            Call SetPYresponse_Plate(MyN, MyPYPlates(0), HRES.MyPlates(0), Plate0ULT, PlateSUM, 1.0, HA, k_helical, True, True, Pni, HP)

            'Lets optimize the mplate locations to that of the interp plates instead of the lead plate as postion matters and may sure the lead plate and tip plate have the same postion'
            'this will make the shaft longer then it should be but for purposes of loading the shaft so we do grouted ot ungroutded will be slightly conservative
            MyPYPlates(0).POS = Sqrt((HP.MyPlates(i).X - MyY) ^ 2 + (HP.MyPlates(i).Z - MyX) ^ 2 + (HP.MyPlates(i).Y - MyZ) ^ 2)


            'this section of helical piles build out the shaft on grout ( or augers no grout)'
            If Ymax > 0 Then
                ' Only positions are set for the upper plates. MyPYPlates(Ymax).POS is the
                ' boundary tested at 196.
                For i = 1 To Ymax

                    MyPYPlates(i).POS = Sqrt((HP.MyPlates(i).X - MyY) ^ 2 + (HP.MyPlates(i).Z - MyX) ^ 2 + (HP.MyPlates(i).Y - MyZ) ^ 2)

                Next

            End If

            Dim p_conv As Double
            Dim pile_ShaftPerimeter As Double

            'set up some initial variables '

            'determine if the shaft is grouted or ungrouted based on monotube results'
            p_conv = H.Dp
            If HP.ShaftIsGrouted = True Then p_conv = HP.ShaftGroutDiameter


            ' For example, a diameter of 0.25 with ConvDX = 1 gives a perimeter of about 0.785.
            pile_ShaftPerimeter = PI * p_conv * DS1.ProjectInfo.ConvDX
            ' An ungrouted pile with a defined section uses the user perimeter instead of pi times
            ' the diameter. A grouted shaft always keeps the grout perimeter.
            If HP.ShaftIsGrouted = False And H.SectionType <> MOD_Helical.SectionTypes.None Then
                pile_ShaftPerimeter = H.PerimeterUser * DS1.ProjectInfo.ConvDX

            End If

            'set up some initial variables '
            Dim MaxZ As Integer = HRES.StressPoints(MyN).Z.GetUpperBound(0)
            ' MaxZ is the highest stress-point index. The segments between consecutive points
            ' number MaxZ, indexed 0 to MaxZ - 1. With a single stress point the arrays are empty
            ' and the loop does not run.
            Dim MyPYZ(MaxZ - 1) As MOD_HelicalPileResults.PYresponse
            ' This starts at -1 so the first segment, the one at j = MaxZ, gets index 0. Every
            ' per-segment array below follows this order.
            Dim PYindexShaft As Integer = -1

            Dim shaftFrictionPoints(MaxZ - 1) As Double

            Dim Shaft_ULT_bySegment As Double = 0.0
            Dim Shaft_L_bySegment As Double = 0.0
            Dim Shaft_ULT_Grout_bySegment As Double
            Dim Shaft_ULT_Cylinder_bySegment As Double

            Dim LimitSoilLayerType As Boolean = False

            ' Each of these conditions makes the perimeter vary along the shaft. When any of them
            ' holds, the perimeter is recomputed for every segment instead of using the constant
            ' value above.
            If HP.ShaftIsGrouted = True And HP.ShaftGroutLimitLength = True Then LimitSoilLayerType = True
            If H.HasExternalPipe = True Then LimitSoilLayerType = True
            If H.HasExternalRC = True Then LimitSoilLayerType = True

            If HP.GeneralType = MODGlobal.HPgeneralType.HelicalPile Then
                If (HP.MyFins Is Nothing) = False Then
                    If HP.MyFins.Count > 0 Then LimitSoilLayerType = True

                End If

            End If

            'set up the stress points to create PY curves'
            'work from tip up to the ground surface'
            For j = MaxZ To 1 Step -1

                PYindexShaft += 1

                Dim SegmentShaft_L As Double = 0.0
                Dim SegmentShaft_ULT As Double = 0.0

                'set elevation'
                MyPYZ(PYindexShaft).POS = Sqrt((HRES.StressPoints(MyN).X(j - 1) - MyY) ^ 2 + (HRES.StressPoints(MyN).Z(j - 1) - MyX) ^ 2 + (HRES.StressPoints(MyN).Y(j - 1) - MyZ) ^ 2)

                Dim SegmentShaft_atPlate As Boolean = False


                ' A segment whose start lies beyond the uppermost plate's POS uses friction on the
                ' pile or grout perimeter. All other segments use cylinder friction between the
                ' plates.
                If MyPYZ(PYindexShaft).POS > MyPYPlates(Ymax).POS Then
                    'use stress point
                    SegmentShaft_ULT = 0.0

                    'grouted or not'
                    If LimitSoilLayerType = True Then
                        Dim shaft_p1, shaft_p2 As Double
                        shaft_p1 = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), j - 1, H, DS1, HP, Nothing)
                        shaft_p2 = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), j, H, DS1, HP, Nothing)
                        ' This is the average perimeter of the segment's two ends. Ends of 0.8 and
                        ' 1.2 give 1.0.
                        pile_ShaftPerimeter = 0.5 * (shaft_p1 + shaft_p2)

                    End If

                    ' SegmentShaft_L starts at 0 for each segment. Only a positive value after
                    ' this call produces an axial stiffness entry at 275.
                    SegmentShaft_ULT = IntegrateStressPointsShaftFriction(HRES.StressPoints(MyN), j - 1, j, pile_ShaftPerimeter, SegmentShaft_L)

                    Shaft_ULT_Grout_bySegment += SegmentShaft_ULT
                Else
                    If LimitSoilLayerType = True Then
                        Dim shaft_p1, shaft_p2 As Double
                        shaft_p1 = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), j - 1, H, DS1, HP, Nothing)
                        shaft_p2 = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), j, H, DS1, HP, Nothing)
                        pile_ShaftPerimeter = 0.5 * (shaft_p1 + shaft_p2)

                    End If

                    SegmentShaft_ULT = IntegrateStressPointsCylinderFriction(HRES.StressPoints(MyN), j - 1, j, SegmentShaft_L, DS1.ProjectInfo)

                    Shaft_ULT_Cylinder_bySegment += SegmentShaft_ULT

                    SegmentShaft_atPlate = True

                End If

                Shaft_ULT_bySegment += SegmentShaft_ULT
                Shaft_L_bySegment += SegmentShaft_L

                'Set the MyPYZ Response'
                Call PassPtoPYresponse(MyPYZ(PYindexShaft), SegmentShaft_ULT, PYinterp, 0.99, False, 0.0)

                ' A segment with zero capacity keeps only the curve from PassPtoPYresponse and
                ' gets no friction curve.
                If SegmentShaft_ULT > 0 Then

                    ' This evaluates as (E / 2) * (1 + v). For E = 20000 and v = 0.3 it gives
                    ' 13000. The layer is taken from SL(j), but the stress is taken from point j -
                    ' 1.
                    Dim Eb As Double = MODsoils.SoilModel_ReturnE(HRES.StressPoints(MyN).SL(j), HRES.StressPoints(MyN).SVeff(j - 1), False) / 2 * (1 + HRES.StressPoints(MyN).SL(j).PoissonRatio)

                    'calculated Kz' based on masters thesis (1993) of michael Day and 1991 paper by same author
                    ' Day, M. M. (1992). Pile Foundation Research and Development Project: Kz Curves from Pile Load Tests Simulated with the Finite Element Method (No. R&D PROJECT 124926).


                    'needs to be diffirent in grout vs cylinder mode as diameters may diifer


                    If SegmentShaft_atPlate = False Then
                        ' Fins are considered in compression: the larger of the grout diameter and
                        ' D_FINS at the point is used.
                        If LimitSoilLayerType = True Then
                            'grouted pile limit one the grout surface'
                            Dim p2 As Double = Return_ShaftGroutDiameterAtPoint(HRES.StressPoints(MyN), j, H, DS1, HP, OptIncludeExternalRC, Nothing)

                            'consider the effects of fins'
                            p2 = Max(p2, HRES.StressPoints(MyN).D_FINS(j))

                            ' B2 is the point diameter divided by ConvDX. The branch at 259 passes
                            ' p_conv without that division.
                            Dim B2 As Double = p2 / DS1.ProjectInfo.ConvDX

                            Call SetPYresponse_ShaftFriction(MyPYZ(PYindexShaft), Eb, pile_ShaftPerimeter, B2, k_helical, SegmentShaft_ULT, SegmentShaft_L, DS1.ProjectInfo, HP.MyPlates(0).D, EXP, RM, HRES.StressPoints(MyN).SL(j).Model, HRES.StressPoints(MyN).SL(j).UseStrainSoftening, HRES.StressPoints(MyN).SL(j), B2, HA, HP)

                        Else
                            Call SetPYresponse_ShaftFriction(MyPYZ(PYindexShaft), Eb, pile_ShaftPerimeter, p_conv, k_helical, SegmentShaft_ULT, SegmentShaft_L, DS1.ProjectInfo, HP.MyPlates(0).D, EXP, RM, HRES.StressPoints(MyN).SL(j).Model, HRES.StressPoints(MyN).SL(j).UseStrainSoftening, HRES.StressPoints(MyN).SL(j), p_conv, HA, HP)

                        End If

                    Else

                        'plates rest on cylinders radius of cylinder, not what ever may or may not be grouted at the plates which are really just fully greased coated or fully poured over with grout'
                        Dim p2 As Double = HRES.StressPoints(MyN).D_Cylinder(PYindexShaft)
                        ' D_Cylinder is indexed by the segment counter, where 0 is the deepest
                        ' segment, not by the stress-point index j.
                        Dim P_cyl As Double = PI * p2 * DS1.ProjectInfo.ConvDX

                        Call SetPYresponse_ShaftFriction(MyPYZ(PYindexShaft), Eb, P_cyl, p2, k_helical, SegmentShaft_ULT, SegmentShaft_L, DS1.ProjectInfo, HP.MyPlates(0).D, EXP, RM, HRES.StressPoints(MyN).SL(j).Model, HRES.StressPoints(MyN).SL(j).UseStrainSoftening, HRES.StressPoints(MyN).SL(j), p2, HA, HP)
                    End If

                End If


                If SegmentShaft_L > 0 Then

                    'calculate kz'
                    Dim StressPointDistanceFromPile As Double = StressPointDistanceFromPileStart(HP, HRES.StressPoints(MyN), j - 1)
                    ' Entries stay 0 for segments with no length.
                    shaftFrictionPoints(PYindexShaft) = Kaxial_Shaft(MyN, H, SegmentShaft_L, HA, DS1.ProjectInfo, HA.Settlement_IncludeCorrosion, True, StressPointDistanceFromPile, HP, HRES)

                End If

            Next

            'This is the MCE'
            'Set Kz for top of pile'
            Dim shaft_KS_full As Double = Kaxial_Shaft(MyN, H, HP.Lfree, HA, DS1.ProjectInfo, HA.Settlement_IncludeCorrosion, True, HP.Lfree - 1, HP, HRES)


            ' This keeps only the combined lead/tip plate response. It must come after the loop,
            ' because the loop reads MyPYPlates(Ymax).POS.
            ReDim Preserve MyPYPlates(0)
            Const MyPYtrim As Integer = 10

            'adds in the interpolated cylinder PY's into the final output this is based on the start of HP.MyPlates'
            Dim MyWT() As Double
            Call SetYinputForPYresponse(MyPYPlates, MyPYZ, MyPYtrim, MyWT)
            Call IterateSettlementsDetailedMethod(HRES.PYresponse(MyN), MyPYPlates, MyPYZ, shaftFrictionPoints, shaft_KS_full, MyWT, True, 25)


        End Sub

        ''' <summary>
        ''' Tension cylinder mode. The base is the plate at index Ymax alone, with no tip plate
        ''' added. The lower plates take their displacement grid from it with zero load.
        ''' </summary>
        Public Sub PerformSettlementAnalysis_CylinderDetailedModeTension(ByRef MyN As Integer, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef H As MOD_Helical.Helical_Anchor, ByRef HP As MOD_Helical.Helical_Pile, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef HRES As MOD_HelicalPileResults.HelicalPileResults, ByVal OptIncludeExternalRC As Boolean)
            'defines p-y behavior in helical piles in tension, based on cylinder method calculation'

            'set up terms for determing cylinders'
            Dim MyX As Double = (HP.Z - (HP.Lfree + HP.Lfix) * Sin(HP.Angle * PI / 180))
            Dim MyY As Double = (HP.X - (HP.Lfree + HP.Lfix) * Cos(HP.Angle * PI / 180) * Cos(ToRadians(HP.AnglePlan)))
            Dim MyZ As Double = (HP.Y - (HP.Lfree + HP.Lfix) * Cos(HP.Angle * PI / 180) * Sin(ToRadians(HP.AnglePlan)))

            Dim PYinterp As Integer = 10

            Dim Ymax As Integer = HP.MyPlates.GetUpperBound(0)
            ' No tip plate capacity or area is added in tension.
            Dim Plate0ULT As Double = HRES.MyPlates(Ymax).CAPGEOULT_TENS(MyN)
            Dim PlateSUM As Double = HP.MyPlates(Ymax).Ah
            Dim EXP As Double = HA.Settlement_Shaft_EXP
            Dim RM As Double = HA.Settlement_Shaft_RM
            Dim k_helical As Integer = 3

            'start with the tip '
            Dim MyPYPlates(Ymax) As MOD_HelicalPileResults.PYresponse
            Dim tempDistE As Double = 1.0
            Dim i As Integer

            ' No net past pressure is applied in tension.
            Call PassPtoPYresponse(MyPYPlates(Ymax), Plate0ULT, PYinterp, 0.99, False, 0.0)

            ' The disturbance factor is read only when it is enabled, and it is indexed by the
            ' base plate Ymax.
            If HA.ConsiderDisturbanceEffects = True Then tempDistE = CodeTables.PileHandler.Return_Installation_Distrurbance_EL_Tension(Ymax)
            Call SetPYresponse_Plate(MyN, MyPYPlates(Ymax), HRES.MyPlates(Ymax), Plate0ULT, PlateSUM, tempDistE, HA, k_helical, True, False, 0.0, HP)

            'Lets optimize the mplate locations to that of the interp plates instead of the lead plate as postion matters and may sure the lead plate and tip plate have the same postion'
            'this will make the shaft longer then it should be but for purposes of loading the shaft so we do grouted ot ungroutded will be slightly conservative
            i = Ymax
            ' i is set explicitly here because the base plate is the last one, not index 0.
            MyPYPlates(Ymax).POS = Sqrt((HP.MyPlates(i).X - MyY) ^ 2 + (HP.MyPlates(i).Z - MyX) ^ 2 + (HP.MyPlates(i).Y - MyZ) ^ 2)


            'this section of helical piles build out the shaft on grout ( or augers no grout)'
            If Ymax > 0 Then
                ' Only positions are set for the plates other than Ymax.
                For i = 0 To Ymax - 1

                    MyPYPlates(i).POS = Sqrt((HP.MyPlates(i).X - MyY) ^ 2 + (HP.MyPlates(i).Z - MyX) ^ 2 + (HP.MyPlates(i).Y - MyZ) ^ 2)

                Next

            End If


            Dim p_conv As Double
            Dim pile_ShaftPerimeter As Double

            'set up some initial variables '

            'determine if the shaft is grouted or ungrouted based on monotube results'
            p_conv = H.Dp
            If HP.ShaftIsGrouted = True Then p_conv = HP.ShaftGroutDiameter

            pile_ShaftPerimeter = PI * p_conv * DS1.ProjectInfo.ConvDX
            If HP.ShaftIsGrouted = False And H.SectionType <> MOD_Helical.SectionTypes.None Then
                pile_ShaftPerimeter = H.PerimeterUser * DS1.ProjectInfo.ConvDX
            End If

            'set up some initial variables '
            Dim MaxZ As Integer = HRES.StressPoints(MyN).Z.GetUpperBound(0)

            Dim MyPYZ(MaxZ - 1) As MOD_HelicalPileResults.PYresponse
            Dim PYindexShaft As Integer = -1

            Dim shaftFrictionPoints(MaxZ - 1) As Double

            Dim Shaft_ULT_bySegment As Double = 0.0
            Dim Shaft_L_bySegment As Double = 0.0
            Dim Shaft_ULT_Grout_bySegment As Double
            Dim Shaft_ULT_Cylinder_bySegment As Double

            Dim LimitSoilLayerType As Boolean = False

            If HP.ShaftIsGrouted = True And HP.ShaftGroutLimitLength = True Then LimitSoilLayerType = True
            If H.HasExternalPipe = True Then LimitSoilLayerType = True
            If H.HasExternalRC = True Then LimitSoilLayerType = True

            If HP.GeneralType = MODGlobal.HPgeneralType.HelicalPile Then
                If (HP.MyFins Is Nothing) = False Then
                    If HP.MyFins.Count > 0 Then LimitSoilLayerType = True

                End If

            End If

            'set up the stress points to create PY curves'
            'work from tip up to the ground surface'
            For j = MaxZ To 1 Step -1

                PYindexShaft += 1

                Dim SegmentShaft_L As Double = 0.0
                Dim SegmentShaft_ULT As Double = 0.0

                'set elevation'
                MyPYZ(PYindexShaft).POS = Sqrt((HRES.StressPoints(MyN).X(j - 1) - MyY) ^ 2 + (HRES.StressPoints(MyN).Z(j - 1) - MyX) ^ 2 + (HRES.StressPoints(MyN).Y(j - 1) - MyZ) ^ 2)


                Dim SegmentShaft_atPlate As Boolean = False

                If MyPYZ(PYindexShaft).POS > MyPYPlates(Ymax).POS Then

                    SegmentShaft_ULT = 0.0
                    'use stress point'

                    If LimitSoilLayerType = True Then

                        Dim shaft_p1, shaft_p2 As Double
                        shaft_p1 = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), j - 1, H, DS1, HP, Nothing)
                        shaft_p2 = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), j, H, DS1, HP, Nothing)
                        pile_ShaftPerimeter = 0.5 * (shaft_p1 + shaft_p2)

                    End If

                    SegmentShaft_ULT = IntegrateStressPointsShaftFriction(HRES.StressPoints(MyN), j - 1, j, pile_ShaftPerimeter, SegmentShaft_L)

                    Shaft_ULT_Grout_bySegment = Shaft_ULT_Grout_bySegment + SegmentShaft_ULT


                Else

                    If LimitSoilLayerType = True Then

                        Dim shaft_p1, shaft_p2 As Double
                        shaft_p1 = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), j - 1, H, DS1, HP, Nothing)
                        shaft_p2 = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), j, H, DS1, HP, Nothing)
                        pile_ShaftPerimeter = 0.5 * (shaft_p1 + shaft_p2)

                    End If

                    SegmentShaft_ULT = IntegrateStressPointsCylinderFriction(HRES.StressPoints(MyN), j - 1, j, SegmentShaft_L, DS1.ProjectInfo)

                    SegmentShaft_atPlate = True

                    Shaft_ULT_Cylinder_bySegment = Shaft_ULT_Cylinder_bySegment + SegmentShaft_ULT

                End If

                Shaft_ULT_bySegment = Shaft_ULT_bySegment + SegmentShaft_ULT
                Shaft_L_bySegment = Shaft_L_bySegment + SegmentShaft_L

                'Set the MyPYZ Response'
                Call PassPtoPYresponse(MyPYZ(PYindexShaft), SegmentShaft_ULT, PYinterp, 0.99, False, 0.0)

                If SegmentShaft_ULT > 0 Then


                    Dim Eb As Double = MODsoils.SoilModel_ReturnE(HRES.StressPoints(MyN).SL(j), HRES.StressPoints(MyN).SVeff(j - 1), False) / 2 * (1 + HRES.StressPoints(MyN).SL(j).PoissonRatio)

                    'calculated Kz' based on masters thesis (1993) of michael Day and 1991 paper by same author
                    ' Day, M. M. (1992). Pile Foundation Research and Development Project: Kz Curves from Pile Load Tests Simulated with the Finite Element Method (No. R&D PROJECT 124926).


                    'needs to be diffirent in grout vs cylinder mode as diameters may diifer


                    If SegmentShaft_atPlate = False Then

                        ' In tension only a grout length limit switches to the diameter at the
                        ' point, and fins are not considered. The other LimitSoilLayerType causes
                        ' still change the perimeter at 411 and 427, but here they use p_conv.
                        If HP.ShaftIsGrouted = True And HP.ShaftGroutLimitLength = True Then

                            Dim p2 As Double = Return_ShaftGroutDiameterAtPoint(HRES.StressPoints(MyN), j, H, DS1, HP, OptIncludeExternalRC, Nothing)


                            Dim B2 As Double = p2 / DS1.ProjectInfo.ConvDX

                            Call SetPYresponse_ShaftFriction(MyPYZ(PYindexShaft), Eb, pile_ShaftPerimeter, B2, k_helical, SegmentShaft_ULT, SegmentShaft_L, DS1.ProjectInfo, HP.MyPlates(0).D, EXP, RM, HRES.StressPoints(MyN).SL(j).Model, HRES.StressPoints(MyN).SL(j).UseStrainSoftening, HRES.StressPoints(MyN).SL(j), B2, HA, HP)

                        Else

                            Call SetPYresponse_ShaftFriction(MyPYZ(PYindexShaft), Eb, pile_ShaftPerimeter, p_conv, k_helical, SegmentShaft_ULT, SegmentShaft_L, DS1.ProjectInfo, HP.MyPlates(0).D, EXP, RM, HRES.StressPoints(MyN).SL(j).Model, HRES.StressPoints(MyN).SL(j).UseStrainSoftening, HRES.StressPoints(MyN).SL(j), p_conv, HA, HP)

                        End If

                    Else

                        'plates rest on cylinders radius of cylinder, not what ever may or may not be grouted at the plates which are really just fully greased coated or fully poured over with grout'
                        Dim p2 As Double = HRES.StressPoints(MyN).D_Cylinder(PYindexShaft)
                        Dim P_cyl As Double = PI * p2 * DS1.ProjectInfo.ConvDX

                        Call SetPYresponse_ShaftFriction(MyPYZ(PYindexShaft), Eb, P_cyl, p2, k_helical, SegmentShaft_ULT, SegmentShaft_L, DS1.ProjectInfo, HP.MyPlates(0).D, EXP, RM, HRES.StressPoints(MyN).SL(j).Model, HRES.StressPoints(MyN).SL(j).UseStrainSoftening, HRES.StressPoints(MyN).SL(j), p2, HA, HP)

                    End If

                End If

                If SegmentShaft_L > 0 Then

                    Dim StressPointDistanceFromPile As Double = StressPointDistanceFromPileStart(HP, HRES.StressPoints(MyN), j - 1)
                    'calculate kz'
                    shaftFrictionPoints(PYindexShaft) = Kaxial_Shaft(MyN, H, SegmentShaft_L, HA, DS1.ProjectInfo, HA.Settlement_IncludeCorrosion, True, StressPointDistanceFromPile, HP, HRES)

                End If

            Next


            'This is the MCE'
            'Set Kz for top of pile'

            Dim shaft_KS_full As Double = Kaxial_Shaft(MyN, H, HP.Lfree, HA, DS1.ProjectInfo, HA.Settlement_IncludeCorrosion, True, HP.Lfree - 1, HP, HRES)


            'adds in the interpolated cylinder PY's into the final output this is based on the start of HP.MyPlates'
            If Ymax > 0 Then

                ' ii is the upper bound of the base plate's curve. Every other plate is sized to
                ' match it.
                Dim ii As Integer = MyPYPlates(Ymax).y.GetUpperBound(0)

                'loop thru lead plates add the cylinder shaft displacement up to the last plate, ignore thk - top as that has already be measured'

                For j = 0 To Ymax - 1

                    ' Without Preserve the new P array is all zeros, so these plates add no load.
                    ' Only their displacement grid is copied from plate Ymax.
                    ReDim MyPYPlates(j).P(ii)

                    Call Array_Copy(MyPYPlates(Ymax).y, MyPYPlates(j).y, 0.0)

                Next

            End If

            Dim MyWT() As Double
            Const tensionPYSectionInterp As Integer = 10

            Call SetYinputForPYresponse(MyPYPlates, MyPYZ, tensionPYSectionInterp, MyWT)
            'interate settlments add in on psf'

            Call IterateSettlementsDetailedMethod_TENSION(HRES.PYresponse(MyN), MyPYPlates, MyPYZ, shaftFrictionPoints, shaft_KS_full, MyWT)

        End Sub


#Region "iteratesettActually"

        ''' <summary>
        ''' Combines the base curve, shaft curve, optional friction curve and springs in series at
        ''' each base point. At each step it adds base P, then shaft spring displacement, then shaft
        ''' P at that y, then friction P and its spring, then the free-length spring on the total
        ''' load. Changing this order changes which load each spring carries. The output has as many
        ''' points as PYbase.
        ''' </summary>
        Public Sub IterateSettlements_SimpleCylinderMode(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef PYbase As MOD_HelicalPileResults.PYresponse, ByRef PYshaft As MOD_HelicalPileResults.PYresponse, ByRef kShaft As Double, ByRef kFree As Double, ByRef PYshaftFriction As MOD_HelicalPileResults.PYresponse, ByRef KshaftFriction As Double)

            'Add shaft effects back into the PYPlate'
            'bottom loaded shaft and there is no honeycombing of shaft displacement relationship to settlement'

            'grab some values based on upper limit of PYbase'
            Dim trim As Integer = PYbase.y.GetUpperBound(0)

            'resize pyresponse'
            ResizePYresponse(PY, trim)

            ' Point 0 is pinned at zero load and zero displacement, so the loop starts at 1.
            PY.y(0) = 0.0
            PY.P(0) = 0.0

            Dim yi As Double
            Dim Pi_interp As Double
            Dim PYi As Double
            Dim PYi_spring As Double

            For j = 1 To trim

                yi = PYbase.y(j)
                Pi_interp = PYbase.P(j)

                ' A spring whose stiffness is not positive is skipped, which treats that part as
                ' rigid.
                If kShaft > 0 Then

                    'set up spring if nonzero'
                    PYi_spring = DX_Spring(Pi_interp, kShaft)
                    'add displacement to bottom of cylinder to the current classification elevation'
                    yi += PYi_spring
                End If

                'finds the load at a specific depth, based on an assigned combo stiffness'
                PYi = ReturnPatY(PYshaft, yi)
                'gets P at the bottom of cylinder, PYbase combo load'
                Pi_interp += PYi

                ' The check reads index 1, so PYshaftFriction must have at least two points. A
                ' zero first load point skips the friction curve and its spring.
                If PYshaftFriction.P(1) > 0 Then
                    'check to make sure that we have friction resistance before ading these loads'
                    PYi = ReturnPatY(PYshaftFriction, yi)
                    'gets P at the bottom of cylinder, PYbase combo load'
                    Pi_interp += PYi

                    If KshaftFriction > 0 Then
                        'set up spring if nonzero'

                        PYi_spring = DX_Spring(Pi_interp, KshaftFriction)
                        'add displacement to bottom of cylinder to the current classification elevation'
                        yi += PYi_spring
                    End If

                End If

                ' The free-length spring is applied last, so it carries the full accumulated load
                ' of base, shaft and friction.
                If kFree > 0 Then
                    'set up spring if nonzero'

                    PYi_spring = DX_Spring(Pi_interp, kFree)
                    'add displacement to bottom of cylinder to the current classification elevation'
                    yi += PYi_spring
                End If

                'record the full response at the selected layer boundary'
                'this must go by elevation, and convention is top of cylinder depth is at the base of the helix so no plates are skipped'
                PY.P(j) = Pi_interp
                PY.y(j) = yi


            Next
        End Sub

#End Region

    End Class

End Module
