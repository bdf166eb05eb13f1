' Estimates ultimate capacity and installation torque for a helical pile from geotechnical results
' already stored per plate and along a stress-point profile. The capacity method adds up two
' candidate totals from plate capacities, tip plate capacity and shaft friction, and keeps the
' smaller or larger one. The shaft friction comes from the Return_ShaftForTorqueGEO overloads,
' which integrate tf_shaftForTorque between consecutive nodes of SP using the trapezoid rule. The
' friction-method torque adds shaft, tip, plate cohesion and friction, and first-plate bearing
' terms. MyN indexes the soil or load case in every per-plate array.
Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator


        ''' <summary>
        ''' Returns PRES0 or PRES1 as the installation capacity. RES.MyPlates must hold at least one
        ''' plate, because index 0 and the upper bound are read directly.
        ''' </summary>
        Public Function CapacityForTorqueInstallation(ByRef MyN As Integer,
                                                      ByRef H As MOD_Helical.Helical_Anchor,
                                                      ByRef DS As SummaryTableBuilder.DesignSection,
                                                      ByRef SP As MOD_HelicalPileResults.StressPoint,
                                                      ByRef RES As MOD_HelicalPileResults.HelicalPileResults,
                                                      ByRef HP As MOD_Helical.Helical_Pile,
                                                      ByVal TorqueCapMaxMode As Integer)

            ' These result fields are only cleared here and are not filled in by this method.
            RES.TorqueIsCalculated = False
            RES.Ztorque = Nothing
            RES.Zdepth = Nothing
            Dim PRES0 As Double
            Dim PRES1 As Double

            Dim TRES1 As Double = Return_ShaftForTorqueGEO(H, DS, SP)
            Dim I0 As Integer
            Dim SN As Double
            For I0 = 0 To RES.MyPlates.GetUpperBound(0)
                SN += RES.MyPlates(I0).CAPGEOULT(MyN)
            Next
            ' PRES1 is every plate plus shaft friction along the full profile plus the tip, e.g.
            ' plates 100 and 80, shaft 30 and tip 20 give 230.
            PRES1 = SN + TRES1 + RES.MyTipPlate.CAPGEOULT(MyN)


            Dim N As Integer = RES.MyPlates.GetUpperBound(0)
            ' D is the distance from node 0 to the last plate, so TRES2 counts shaft friction only
            ' down to that plate.
            Dim D As Double = StressPointDistanceToHelicalPlate(0, RES.MyPlates(N), SP)
            Dim TRES2 As Double = Return_ShaftForTorqueGEO(H, DS, SP, D, HP)
            ' PRES0 replaces the plates below the first with the cylinder capacity
            ' FXcylinderGEO_ULT.
            PRES0 = RES.FXcylinderGEO_ULT(MyN) + RES.MyPlates(0).CAPGEOULT(MyN) + TRES2 + RES.MyTipPlate.CAPGEOULT(MyN)
            Dim TT As Double = Math.Min(PRES0, PRES1)


            ' Mode 1 keeps the larger total; any other value keeps the smaller one.
            If TorqueCapMaxMode = 1 Then
                TT = Math.Max(PRES0, PRES1)
            End If

            Return TT

        End Function

        Public Function TorqueFactorPerko2024(ByRef MyD As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Dim PPPD As Double = MyD
            Dim OutValue As Double
            ' Unit systems above 1 scale the diameter by ConvDX and then by 39.37007874015748
            ' before the formula; otherwise MyD is used as given.
            If MyI.UnitSystem > 1 Then
                PPPD *= MyI.ConvDX
                PPPD *= 39.37007874015748
            End If
            ' For a diameter of 24 the factor is 0.94·1 + 0.67 = 1.61, and for 12 it is 2.55. A
            ' zero diameter gives an infinite Double.
            OutValue = 0.94 * (24 / PPPD) + 0.67
            TorqueFactorPerko2024 = OutValue
        End Function

        Public Function Return_ShaftForTorqueGEO(ByRef H As MOD_Helical.Helical_Anchor,
                                              ByRef DS As SummaryTableBuilder.DesignSection,
                                              ByRef SP As MOD_HelicalPileResults.StressPoint) As Double
            Dim RES As Double
            Dim DEL As Double

            Dim D As Double = H.Dp * DS.ProjectInfo.ConvDX

            ' Each segment adds its length times the mean tf of its two end nodes times the
            ' perimeter π·D. Example: length 1, tf 10 and 20, D 0.1 gives 1·15·π·0.1 ≈ 4.71. With
            ' fewer than two nodes the result is 0.
            For I0 = 1 To SP.X.GetUpperBound(0)
                DEL = StressPointDistanceFromNodes(I0 - 1, I0, SP) * (SP.tf_shaftForTorque(I0) + SP.tf_shaftForTorque(I0 - 1)) / 2 * Math.PI * D
                RES += DEL
            Next

            Return_ShaftForTorqueGEO = RES

        End Function

        ''' <summary>
        ''' Works like the three-argument overload but stops at Llimit measured from node 0. HP
        ''' decides which diameter handling is used.
        ''' </summary>
        Public Function Return_ShaftForTorqueGEO(ByRef H As MOD_Helical.Helical_Anchor,
                                              ByRef DS As SummaryTableBuilder.DesignSection,
                                              ByRef SP As MOD_HelicalPileResults.StressPoint,
                                              ByRef Llimit As Double, ByRef HP As MOD_Helical.Helical_Pile) As Double
            Dim RES As Double
            Dim DEL As Double

            Dim D As Double = H.Dp * DS.ProjectInfo.ConvDX

            Dim IsRegularPile As Boolean = True

            ' Only a grouted shaft that also has ShaftGroutLimitLength set takes the second
            ' branch.
            If HP.ShaftIsGrouted Then
                If HP.ShaftGroutLimitLength Then
                    IsRegularPile = False
                End If
            End If

            If IsRegularPile Then
                For I0 = 1 To SP.X.GetUpperBound(0)
                    ' A segment whose far node lies beyond Llimit is left out completely, so the
                    ' sum stops at the last whole segment.
                    If StressPointDistanceFromNodes(0, I0, SP) > Llimit Then Exit For
                    DEL = StressPointDistanceFromNodes(I0 - 1, I0, SP) * (SP.tf_shaftForTorque(I0) + SP.tf_shaftForTorque(I0 - 1)) / 2
                    RES += DEL
                Next
                Return RES * D * Math.PI
            Else
                Dim D1 As Double = D
                Dim D2 As Double = D
                For I0 = 1 To SP.X.GetUpperBound(0)
                    If StressPointDistanceFromNodes(0, I0, SP) > Llimit Then Exit For
                    ' The diameter for each segment is the mean of D1 and D2. After each step D2
                    ' takes the value of D1, and both start at D.
                    DEL = StressPointDistanceFromNodes(I0 - 1, I0, SP) * (SP.tf_shaftForTorque(I0) + SP.tf_shaftForTorque(I0 - 1)) / 2 * (D1 + D2) * Math.PI / 2
                    D2 = D1
                    RES += DEL
                Next
                Return RES

            End If


        End Function

        ''' <summary>
        ''' Sums five torque parts into one value: shaft, tip friction and tip cohesion, helix
        ''' cohesion and friction, and first-plate bearing. ConvDX converts lengths into metric
        ''' units.
        ''' </summary>
        Public Function InstallationTorqueWithFrictionMethod(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection,
                                                             ByRef SP As MOD_HelicalPileResults.StressPoint,
                                                             ByRef HA As MOD_Helical.Helical_Anchor,
                                                             ByRef HRES As MOD_HelicalPileResults.HelicalPileResults) As Double

            Dim i As Double = DS.ProjectInfo.ConvDX 'to metric units

            Dim Pile_Torque_Shaft_Total As Double

            'shaft capacity
            For I0 = 1 To SP.X.GetUpperBound(0)
                Dim LI As Double = StressPointDistanceFromNodes(I0 - 1, I0, SP)
                ' Dbar is half the mean diameter of the two end nodes. Surface is π times the sum
                ' of both end diameters. The segment term multiplies these by the length and by
                ' the sum, not the mean, of the end tf values.
                Dim Dbar As Double = 1 / 2 * (SP.D_Shaft(I0) + SP.D_Shaft(I0 - 1)) * i / 2
                Dim Surface As Double = Math.PI * (SP.D_Shaft(I0) + SP.D_Shaft(I0 - 1)) * i
                Dim FI As Double = LI * (SP.tf_shaftForTorque(I0) + SP.tf_shaftForTorque(I0 - 1)) * Dbar * Surface
                Pile_Torque_Shaft_Total += FI
            Next

            Dim ALPHA As Double = ToRadians(HRES.MyTipPlate.MySL(MyN).FrictionAngle)
            Dim C0 As Double = HRES.MyTipPlate.MySL(MyN).Cohesion * DS.ProjectInfo.ConvC

            Dim D0 As Double = HA.Dp * i
            ' A0 is half of the shaft cross-section area πD0²/4.
            Dim A0 As Double = Math.PI / 2 * D0 ^ 2 / 4
            Dim PD0 As Double
            Dim Alpc0 As Double
            Dim PQ0 As Double

            ' The tip friction torque uses the tip plate's ultimate capacity with a lever arm of
            ' D0/6. The cohesion term PQ0 uses a factor of 9 on half the shaft area.
            PD0 = HRES.MyTipPlate.CAPGEOULT(MyN) * (D0 / 6) * Math.Tan(ALPHA)
            Alpc0 = 9
            PQ0 = Alpc0 * C0 * A0 * (D0 / 6)


            Dim ALPHAb As Double = 2.5

            ' The helix friction multiplier falls as the plate count rises: 2.5 for one plate,
            ' 1.75 for two, and 1.25 for three or more.
            Select Case HRES.MyPlates.GetUpperBound(0) + 1
                Case 1
                    ALPHAb = 2.5
                Case 2
                    ALPHAb = 1.75
                Case Else
                    ALPHAb = 1.25

            End Select

            Dim CR0 As Double
            Dim CA0 As Double
            Dim TC0 As Double
            Dim TA0 As Double
            For I0 = 0 To HRES.MyPlates.GetUpperBound(0)
                ' Plate terms scale with (plate diameter³ − shaft diameter³)/6. The ring outside
                ' the shaft gives the moment.
                CR0 = DS.ProjectInfo.ConvC * HRES.MyPlates(I0).MySL(MyN).Cohesion * ((HRES.MyPlates(I0).D * i) ^ 3 - (D0) ^ 3) / 6

                ' The 2/3 is applied to the angle in radians inside Tan. V_SVE(MyN) acts as the
                ' vertical stress on the plate.
                TC0 = HRES.MyPlates(I0).V_SVE(MyN) * ALPHAb * (Math.Tan(ToRadians(HRES.MyPlates(I0).MySL(MyN).FrictionAngle) * 2 / 3) * ((HRES.MyPlates(I0).D * i) ^ 3 - (D0) ^ 3)) / 6
                TA0 += TC0
                CA0 += CR0
            Next


            Dim n0 As Double = 2
            Dim GT As Double
            GT = 100 'kPa
            ' The 100 kPa reference is converted from unit system 2 into the project's unit system
            ' whenever the project uses another one.
            If DS.ProjectInfo.UnitSystem <> 2 Then
                GT *= ModMain.DetermineUnitConvertorStress(2, DS.ProjectInfo.UnitSystem)
            End If

            Dim D8 As Double
            D8 = HRES.MyPlates(0).D * i


            Dim QB1 As Double
            ' Cohesive bearing is computed for the first plate only, and only when its cohesion is
            ' positive; otherwise QB1 stays 0.
            If HRES.MyPlates(0).MySL(MyN).Cohesion > 0 Then
                Dim uTzkF As Double = Math.Min(0.21 + 0.26 * (GT / HRES.MyPlates(0).MySL(MyN).Cohesion), 1)
                Dim KSC As Double = (1 + (HRES.MyPlates(0).MySL(MyN).Cohesion * DS.ProjectInfo.ConvC) / GT)
                QB1 = 1 / 12 * (KSC) * n0 * Alpc0 * DS.ProjectInfo.ConvC * HRES.MyPlates(0).MySL(MyN).Cohesion * (D8 - D0) * (2 * D8 - D0) * HRES.MyPlates(0).T * i
            End If



            'QB2
            Dim QB2 As Double
            ' The frictional bearing uses 0.06 times the angle in degrees and the Vesic Nq of the
            ' same angle. It is skipped, leaving QB2 at 0, when the angle is not positive.
            If HRES.MyPlates(0).MySL(MyN).FrictionAngle > 0 Then
                Dim PG As Double = 0.06 * HRES.MyPlates(0).MySL(MyN).FrictionAngle 'DEGREES
                Dim NQ As Double = MOD_BearingCapacityFactors.BearingCapacityFactors.Vesic_Nq(ToRadians(HRES.MyPlates(0).MySL(MyN).FrictionAngle))
                QB2 = 1 / 12 * PG * n0 * NQ * HRES.MyPlates(0).V_SVE(MyN) * (D8 - D0) * (2 * D8 - D0) * HRES.MyPlates(0).T * i
            End If


            ' All terms are simply added together with no further weighting.
            InstallationTorqueWithFrictionMethod = PQ0 + PD0 + (CA0 + TA0) + Pile_Torque_Shaft_Total + (QB1 + QB2)

        End Function
    End Class
End Module
