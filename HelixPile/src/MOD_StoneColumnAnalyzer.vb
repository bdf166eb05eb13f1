''' <summary>
''' Builds load-displacement curves for stone column segments at every depth point of a stress
''' point, from closed-form balances between column fill, surrounding soil and a geosynthetic
''' encasement. Two drivers loop over depth indices, choose a column section for each, and append
''' one curve per index to STRP.PYpileSTR, while filling STRP.FRADIAL(iP) with matching loads and
''' encasement forces. One path applies a stress in equal increments and solves the soil vertical
''' stress increment by secant iteration on ReturnShDIFF. The other steps the radial expansion
''' geometrically and reads soil resistance from a passive spring curve plus a fitted cubic
''' encasement law. Small functions hold the step formulas and the stress-dependent stiffness laws.
''' </summary>
Module MOD_StoneColumnAnalyzer
    Public Class StoneColumnAnalyzer
        Function ColumnSegmentElasticCurve(ByRef so As EarthPressure.SoilLayer2, ByRef sc As EarthPressure.SoilLayer2, ByRef SigmaInit As Double, ByRef LoadInc As Double, ByRef MyC As StoneColumnCalculator.StoneColumn, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef dyMAX As Double) As Double
            Dim deltaY As Double
            Dim myRF As Double = 2.0
            Dim Dc As Double = MyC.Diameter / 2
            Return deltaY
        End Function
        'Step 03 StoneColumnElasticityShCol

        Function Delta_sVC(ByRef delta_shs1 As Double, ByRef Kac As Double, ByRef Delta_SigmaVoc As Double) As Double
            ' Inverts Delta_shc: divides the horizontal stress by Kac and subtracts the overburden
            ' term, e.g. 30, Kac 0.3, Delta_SigmaVoc 0 gives 100. A Kac of zero yields infinity or
            ' NaN under Double arithmetic.
            Return (delta_shs1 - Delta_SigmaVoc * Kac) / Kac
        End Function
        'Step 04 StoneColumnElasticityShCol
        Function Delta_shc(ByRef Delta_SigmaVc As Double, ByRef Kac As Double, ByRef Delta_SigmaVoc As Double) As Double
            ' Column horizontal stress is Kac times the total vertical increment, e.g. 100 and 0
            ' with Kac 0.3 gives 30, undoing Delta_sVC.
            Return Delta_SigmaVc * Kac + Delta_SigmaVoc * Kac
        End Function
        'Step 05 StoneColumnElasticityShCol

        Function Delta_shs(ByRef Delta_SigmaVs As Double, ByRef K0s As Double, ByRef Delta_SigmaVos As Double, ByRef K0sStar As Double) As Double
            ' Soil horizontal stress uses K0s for the new vertical increment and K0sStar for the
            ' overburden increment, so the two may carry different earth pressure coefficients.
            Return Delta_SigmaVs * K0s + Delta_SigmaVos * K0sStar
        End Function

        'Step 06 StoneColumnElasticityShCol
        Function FgeoH(ByRef j As Double, ByRef DR_geo As Double, ByRef rGEO As Double) As Double
            ' Hoop force is stiffness times hoop strain DR_geo/rGEO, e.g. J 1000, DR_geo 0.01,
            ' rGEO 0.5 gives 20.
            Return j * DR_geo / rGEO
        End Function
        'Step 07 StoneColumnElasticityShCol

        Function Delta_Sh_GEO(ByRef FgeoH As Double, ByRef rGEO As Double) As Double
            ' Membrane relation turns hoop force into radial pressure, e.g. 20 over radius 0.5
            ' gives 40.
            Return FgeoH / rGEO
        End Function

        'Step 08 StoneColumnElasticityShCol
        Function Delta_Sigma_hDiff(ByRef Delta_shc As Double, ByRef Delta_shs As Double, ByRef Delta_shGEO As Double) As Double
            ' Positive result means the column pushes outward harder than soil and encasement
            ' together resist.
            Return Delta_shc - (Delta_shs + Delta_shGEO)
        End Function

        'Step 09 StoneColumnElasticityShCol
        Function Delta_rc(ByRef Delta_shDIFF As Double, ByRef Estar As Double, ByRef alphaE As Double, ByRef rC As Double) As Double
            ' Radial expansion grows with the unbalance, e.g. 10, Estar 1000, alphaE 0.5, rC 0.4
            ' gives 0.004; alphaE of 1 gives zero.
            Return Delta_shDIFF / Estar * (1 / alphaE - 1) * rC
        End Function
        'Step 10 StoneColumnElasticityShCol
        Function Estar(ByRef vs As Double, ByRef alphaE As Double, ByRef Eoed_s As Double) As Double
            ' Example: vs 0.3, alphaE 0.5, Eoed_s 1000 gives (1.4286 + 1.5385) × 1.3 × 0.4 × 1000
            ' / 0.7, about 2204; vs of 1 divides by zero.
            Return (1 / (1 - vs) + 1 / ((1 + vs) * alphaE)) * (1 + vs) * (1 - 2 * vs) * Eoed_s / (1 - vs)
        End Function

        'Step 11 StoneColumnElasticityShCol
        Function Settlement_S(ByRef Delta_sVS As Double, ByRef Estar As Double, ByRef vs As Double, ByRef Delta_sHdiff As Double, ByRef Ho As Double, ByRef Eoeds As Double) As Double
            ' Settlement over height Ho: vertical strain from Eoeds minus a Poisson-scaled lateral
            ' term from the horizontal unbalance.
            Return Ho * (Delta_sVS / Eoeds - 2 / Estar * (vs / (1 - vs)) * Delta_sHdiff)
        End Function

        'Step 09 StoneColumnElasticityBothCol
        Function Delta_rc(ByRef Delta_rGEO As Double, ByRef rGEO As Double, ByRef rC As Double) As Double
            ' Overload picked by its three arguments: the column radius change equals encasement
            ' radius plus its change, minus the column radius.
            Return Delta_rGEO + rGEO - rC
        End Function

        'Step 10 StoneColumnElasticityBothCol
        Function Eoed_s(ByRef EoedRef As Double, ByRef pref As Double, ByRef pStar As Double, ByRef c As Double, ByRef PHIrad As Double, ByRef m As Double)
            ' Power-law modulus where c·cot(PHIrad) shifts pStar before scaling by pref and
            ' raising to m.
            Return EoedRef * ((pStar + c * cot(PHIrad)) / pref) ^ m
        End Function

        'Step 08 StoneColumnElasticityOneD
        Function Delta_rc_Complete(ByRef Kac As Double, ByRef Delta_sv As Double, ByRef Delta_sVs As Double, ByRef alphaE As Double, ByRef Delta_svOc As Double, ByRef Delta_svOs As Double, ByRef Kos As Double, ByRef Kos_Star As Double, ByRef J As Double, ByRef rGEO As Double, ByRef rC As Double, ByRef Estar As Double) As Double
            ' Solves the linear balance for the radial change: the column term repeats Delta_shc
            ' with vertical stress (Delta_sv − Delta_sVs(1−alphaE))/alphaE, the soil terms repeat
            ' Delta_shs, and J(rGEO−rC)/rGEO² is the encasement pressure share from the gap
            ' between rGEO and rC.
            Dim ZZ As Double = Kac * (Delta_sv / alphaE - Delta_sVs * (1 - alphaE) / alphaE + Delta_svOc) - Kos * Delta_sVs - Kos_Star * Delta_svOs + J * (rGEO - rC) / rGEO ^ 2
            ' Stiffness of both resisting parts combined: the column term from Delta_rc (step 09)
            ' inverted, plus encasement J/rGEO².
            Dim NN As Double = Estar / ((1 / alphaE - 1) * rC) + J / rGEO ^ 2
            Return ZZ / NN
        End Function

        'Step normalized SigmaH difference
        Function SigmaH_balanceDifference(ByRef DeltaRC As Double, ByRef vs As Double, ByRef Kac As Double, ByRef svOS As Double, ByRef Delta_sv As Double, ByRef Delta_sVs As Double, ByRef alphaE As Double,
                                          ByRef Delta_svOc As Double, ByRef Delta_svOs As Double, ByRef Kos As Double, ByRef Kos_Star As Double, ByRef J As Double, ByRef rGEO As Double, ByRef rC As Double, ByRef Estar As Double, ByRef Eoed_s As Double) As Double
            ' NN is the settlement strain of Settlement_S per unit height, with the horizontal
            ' unbalance written out in terms of DeltaRC.
            Dim NN As Double = Delta_sVs / Eoed_s - 2 / Estar * (vs / (1 - vs)) * (Kac * (Delta_sv / alphaE - (1 - alphaE) * Delta_sVs / alphaE) + Delta_svOc - Kos_Star * Delta_sVs - Kos * svOS + J * (rGEO - rC) / rGEO ^ 2 - J * DeltaRC / rGEO ^ 2)
            Dim DD As Double = 1 - rC ^ 2 / (rC + (DeltaRC) ^ 2)
            ' Residual that the secant loop in ColumnSettlementForStressPoint drives toward zero
            ' through ReturnShDIFF.
            Return NN - DD
        End Function


        Sub ColumnSettlementForStressPoints(ByRef MyN As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef alphaE As Double,
                                            ByRef MaxStress As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2))
            ' A new list each call, so earlier curves for this stress point are discarded.
            STRP.PYpileSTR = New List(Of MOD_HelicalPileResults.PYresponse)
            Dim iP As Integer = 1
            Dim CC As New StoneColumnCalculator.StoneColumn
            ' The first entry uses depth index 1 with the section's stored diameter; the loop then
            ' starts again at index 1, so list entry k for k ≥ 1 matches depth index k, and the
            ' second call for index 1 replaces STRP.FRADIAL(1).
            CC = MOD_3D_Project.Project3D.StoneColumnSections(STRP.NHsectionID(iP))
            STRP.PYpileSTR.Add(ColumnSettlementForStressPoint(MyN, STRP, CC, iP, alphaE, MyI, MaxStress, MySoils))
            For iP = 1 To STRP.Z.GetUpperBound(0)
                Dim ccS As New StoneColumnCalculator.StoneColumn
                ccS = MOD_3D_Project.Project3D.StoneColumnSections(STRP.NHsectionID(iP))
                ' Later entries take the shaft diameter of their own depth index.
                ccS.Diameter = STRP.D_Shaft(iP)
                STRP.PYpileSTR.Add(ColumnSettlementForStressPoint(MyN, STRP, ccS, iP, alphaE, MyI, MaxStress, MySoils))
            Next iP


        End Sub
        ''' <summary>
        ''' Same indexing as ColumnSettlementForStressPoints, but each curve comes from prescribed
        ''' radial expansion rather than applied stress increments.
        ''' </summary>
        Sub ColumnSettlementForStressPoints_DK(ByRef MyN As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef alphaE As Double,
                                            ByRef MaxStress As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2))
            STRP.PYpileSTR = New List(Of MOD_HelicalPileResults.PYresponse)
            Dim iP As Integer = 1
            Dim CC As New StoneColumnCalculator.StoneColumn
            CC = MOD_3D_Project.Project3D.StoneColumnSections(STRP.NHsectionID(iP))
            STRP.PYpileSTR.Add(ColumnSettlementForStressPointRadialIncrease(MyN, STRP, CC, iP, alphaE, MyI, MaxStress, MySoils))
            For iP = 1 To STRP.Z.GetUpperBound(0)
                Dim ccS As New StoneColumnCalculator.StoneColumn
                ccS = MOD_3D_Project.Project3D.StoneColumnSections(STRP.NHsectionID(iP))
                ccS.Diameter = STRP.D_Shaft(iP)
                STRP.PYpileSTR.Add(ColumnSettlementForStressPointRadialIncrease(MyN, STRP, ccS, iP, alphaE, MyI, MaxStress, MySoils))
            Next iP


        End Sub
        ''' <summary>
        ''' For each of 20 stress increments up to MaxStress, finds the soil vertical stress
        ''' increment that zeroes the ReturnShDIFF residual, then derives settlement, radial growth
        ''' and load for that step.
        ''' </summary>
        Function ColumnSettlementForStressPoint(ByRef MyN As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef c As StoneColumnCalculator.StoneColumn, ByRef iP As Integer, ByRef alphaE As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                                ByRef MaxStress As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2)) As MOD_HelicalPileResults.PYresponse
            Dim py As New MOD_HelicalPileResults.PYresponse
            ' Arrays get 21 slots; slot 0 stays zero as the curve origin.
            Dim ColumnSegmentNumberOfIncrements As Double = 20
            Dim MySL As EarthPressure.SoilLayer2 = STRP.SL(iP)
            ' Encasement radius sits 0.1% of the diameter outside the column, e.g. D 0.6 gives
            ' 0.3006, a gap of 0.0006.
            Dim rGEO As Double = c.Diameter / 2 + 0.001 * c.Diameter
            Dim DrC As Double = c.Diameter / 2
            Dim MySoil As Double = 1
            ' Column fill is taken from the project soils through the zone at stage MyN; its
            ' friction angle gives the Rankine ka used as column coefficient.
            Dim MySand As EarthPressure.SoilLayer2 = MySoils(c.Zone.GetSoilIndexAtStage(MyN, MySoil))
            Dim ka As Double = MODsoils.Rankine_Ka(MySand.FrictionAngle)
            Dim Ko As Double = MODsoils.Ko_nOCR(MySL)
            ' Same coefficient for overburden and new soil stress.
            Dim KoSTAR As Double = Ko
            Dim latStress As Double = 0
            py.P = New Double(CInt(ColumnSegmentNumberOfIncrements)) {}
            py.y = New Double(CInt(ColumnSegmentNumberOfIncrements)) {}
            Dim dyC As Double = 0

            ' Tributary height is half the span to the neighbours, assuming Z falls with index,
            ' e.g. Z = 0, −1, −2 gives 1 at iP 1 and 0.5 at either end; at least two points are
            ' needed.
            Dim dH As Double = 0
            Dim nZ As Integer = STRP.Z.GetUpperBound(0)
            If iP = 0 Then
                dH = (STRP.Z(0) - STRP.Z(1)) / 2
            ElseIf iP = nZ Then
                dH = (STRP.Z(nZ - 1) - STRP.Z(nZ)) / 2
            Else
                dH = (STRP.Z(iP - 1) - STRP.Z(iP + 1)) / 2
            End If
            ' Zero initial-overburden increments make those terms drop out of every formula.
            Dim dsVOC As Double = 0
            Dim dsVoS As Double = 0
            ' Effective vertical stress of the point relative to the top point.
            Dim SvOS As Double = STRP.SVeff(iP) - STRP.SVeff(0)
            Dim J As Double = ReturnStoneColumnJ(c, MOD_3D_Project.Project3D)
            ' The first two secant guesses are latStress×0.1 and half of it, e.g. latStress 50
            ' gives 5 and 2.5.
            Dim dsv As Double = 0.1
            ' Tolerance scales with load: MaxStress 200 at n 1 gives latStress 10, and with ka
            ' 0.333 a tolerance of about 0.0167.
            Dim dpatY0 As Double = 0.005
            Dim dpatY As Double = 0
            Dim Y As Double = 0
            Dim dyPATdummy As Double = 0
            Dim dsH As Double = 0
            Dim dyPat As Double = 0
            'Stone Column Values 
            Dim Estar0 As Double
            Dim Eoed_s0 As Double
            Dim Delta_rc0 As Double
            Dim Estar1 As Double
            Dim Eoed_s1 As Double
            Dim Delta_rc As Double
            Dim OcrAreaC As Double = Math.PI * DrC ^ 2
            Dim NumIncC As Integer = py.P.GetUpperBound(0)
            STRP.FRADIAL(iP).P = New Double(NumIncC) {}
            STRP.FRADIAL(iP).y = New Double(NumIncC) {}
            For n As Integer = 1 To CInt(ColumnSegmentNumberOfIncrements)
                latStress = MaxStress * n / ColumnSegmentNumberOfIncrements
                dyPat = latStress * dsv
                Y = dyPat * 0.5
                ' Residual at the first guess; also fills Estar0, Eoed_s0 and Delta_rc0 by
                ' reference as fallbacks.
                dyC = ReturnShDIFF(STRP, iP, MySL, latStress, ka, Ko, KoSTAR, Y, alphaE, dsVOC, dsVoS, SvOS, J, rGEO, DrC, Estar0, Eoed_s0, Delta_rc0, MyI)
                dyPATdummy = dyC
                dpatY = dpatY0 * latStress * ka
                ' At most 101 passes; the tolerance test is skipped on the first pass so at least
                ' one secant update happens.
                For jjj = 0 To 100
                    If jjj > 0 AndAlso Math.Abs(dyPATdummy) < dpatY Then Exit For
                    ' Residual at the current guess refreshes Estar1, Eoed_s1 and Delta_rc, which
                    ' later steps reuse.
                    dyPATdummy = ReturnShDIFF(STRP, iP, MySL, latStress, ka, Ko, KoSTAR, dyPat, alphaE, dsVOC, dsVoS, SvOS, J, rGEO, DrC, Estar1, Eoed_s1, Delta_rc, MyI)

                    If Y = dyPat Then Exit For 'exit loop when dy is the same as the previous iteration
                    ' Secant slope from the last two guesses; equal residuals give zero slope and
                    ' a non-finite next guess.
                    dsH = (dyPATdummy - dyC) / (dyPat - Y)
                    Y = dyPat
                    dyC = dyPATdummy

                    ' Secant step toward a zero residual.
                    dyPat -= dyPATdummy / dsH
                    ' Halving keeps the soil stress increment below the effective vertical stress
                    ' at the point.
                    Do While STRP.SVeff(iP) - dyPat <= 0
                        dyPat *= 0.5
                    Loop
                    ' Keeps this pass's stiffness as fallback for the next.
                    Estar0 = Estar1
                    Eoed_s0 = Eoed_s1
                    Delta_rc0 = Delta_rc
                Next jjj
                ' Encasement force and pressure from the converged radial change.
                Dim f_rGEO As Double = FgeoH(J, Delta_rc, rGEO)
                Dim Delta_sHGeo As Double = Delta_Sh_GEO(f_rGEO, rGEO)
                ' Splits the applied stress by area ratio: latStress = alphaE·dsHc +
                ' (1−alphaE)·dyPat, e.g. 50 with dyPat 20 and alphaE 0.5 gives 80.
                Dim dsHc As Double = (latStress - dyPat * (1 - alphaE)) / alphaE
                Dim sigmaHc As Double = Delta_shc(dsHc, ka, dsVOC)
                Dim sigmaHs As Double = Delta_shs(dyPat, Ko, dsVoS, KoSTAR)
                Dim dsh_diff As Double = Delta_Sigma_hDiff(sigmaHc, sigmaHs, Delta_sHGeo)
                ' A non-positive modulus from the last pass is replaced by the previous pass's
                ' value.
                If Eoed_s1 <= 0 Then Eoed_s1 = Eoed_s0
                If Estar1 <= 0 Then Estar1 = Estar0
                Dim Ssettlement As Double = Settlement_S(dyPat, Estar1, MySL.PoissonRatio, dsh_diff, dH, Eoed_s1)


                ' Annulus area gained by the column per unit tributary height, e.g. DrC 0.3,
                ' Delta_rc 0.01, dH 1 gives about 0.0192.
                Dim f_Radial As Double = Math.PI * ((DrC + Delta_rc) ^ 2 - DrC ^ 2) / (dH)
                ' Fill stiffness at a stress raised by half the column increment; ReturnERef
                ' averages its two stress arguments.
                Dim E1 As Double = ReturnERef(MySand, STRP.SVeff(iP) + 0.5 * dsHc, (0.5 * dsHc + STRP.SVeff(iP)) * Ko, MyI)
                Dim Eoed1 As Double = EoedFromEref(E1, MySand.PoissonRatio)
                ' Compression index chosen so the log law matches Eoed1 for half the increment,
                ' then applied to the full increment over dH.
                Dim cce As Double = CceFromEoed(STRP.SVeff(iP), Eoed1, 0.5 * dsHc)
                Dim locRadialStrain As Double = ReturnSettlementFromCcLog(STRP.SVeff(iP), dsHc, STRP.SVeff(iP), dH, cce)

                f_Radial += locRadialStrain
                ' Load is column vertical stress increment times original column area.
                py.P(n) = dsHc * OcrAreaC
                py.y(n) = -Ssettlement * MyI.ConvLD
                ' Displacement is radial gain plus compression, scaled by MyI.ConvLD.
                py.y(n) = f_Radial * MyI.ConvLD
                STRP.FRADIAL(iP).P(n) = py.P(n)
                ' FRADIAL y stores the encasement hoop force, not a displacement.
                STRP.FRADIAL(iP).y(n) = f_rGEO
            Next n
            ' Walks from the top index down so that, if Array_RemoveItem shortens the arrays,
            ' indices still to be visited stay valid; index 0 is never tested.
            For i = py.P.GetUpperBound(0) To 1 Step -1
                If py.y(i) < 0 Then
                    Array_RemoveItem(py.y, i)
                    Array_RemoveItem(py.P, i)
                    Array_RemoveItem(STRP.FRADIAL(iP).y, i)
                    Array_RemoveItem(STRP.FRADIAL(iP).P, i)
                End If
            Next
            Return py
        End Function
        Function ReturnShDIFF(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef iP As Integer, ByRef MySL As EarthPressure.SoilLayer2, ByRef q As Double, ByRef Kac As Double, ByRef Kos As Double,
                              ByRef KoSTAR As Double, ByRef delta_sVS As Double, ByRef alphaE As Double, ByRef DeltaSvOC As Double, ByRef DeltaSVoS As Double, ByRef SvOS As Double, ByRef J As Double, ByRef rGEO As Double, ByRef rC As Double, ByRef Estar1 As Double, ByRef Eoeds As Double, ByRef DeltaRC As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            ' Soil stiffness is evaluated at the effective vertical stress plus half the trial
            ' increment delta_sVS.
            Dim latStress As Double = STRP.SVeff(iP) + delta_sVS / 2
            ' The cohesion shift is applied only for a positive friction angle; otherwise the
            ' power law uses stress alone.
            If MySL.FrictionAngle > 0 Then
                Eoeds = MySL.Eoed * ((latStress + MyI.ConvC * MySL.Cohesion * cot(ToRadians(MySL.FrictionAngle))) / MySL.Pref) ^ MySL.ModulusExponent
            Else
                Eoeds = MySL.Eoed * ((latStress + MyI.ConvC * MySL.Cohesion * 0) / MySL.Pref) ^ MySL.ModulusExponent
            End If
            Estar1 = Estar(MySL.PoissonRatio, alphaE, Eoeds)
            ' q is the applied stress, delta_sVS the trial soil increment; DeltaRC returns to the
            ' caller by reference.
            DeltaRC = Delta_rc_Complete(Kac, q, delta_sVS, alphaE, DeltaSvOC, DeltaSVoS, Kos, KoSTAR, J, rGEO, rC, Estar1)

            ReturnShDIFF = SigmaH_balanceDifference(DeltaRC, MySL.PoissonRatio, Kac, SvOS, q, delta_sVS, alphaE, DeltaSvOC, DeltaSVoS, Kos, KoSTAR, J, rGEO, rC, Estar1, Eoeds)

        End Function

        Function ReturnEoedsRef(ByRef MySL As EarthPressure.SoilLayer2, ByRef svEFF As Double, ByRef LatStress As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            ' Modulus is taken at the mean of the two stresses passed in.
            Dim _LatStress = (svEFF + LatStress) / 2
            If MySL.FrictionAngle > 0 Then
                Return MySL.Eoed * ((_LatStress + MyI.ConvC * MySL.Cohesion * cot(ToRadians(MySL.FrictionAngle))) / MySL.Pref) ^ MySL.ModulusExponent
            Else
                Return MySL.Eoed * ((_LatStress + MyI.ConvC * MySL.Cohesion * 0) / MySL.Pref) ^ MySL.ModulusExponent
            End If
        End Function
        Function ReturnERef(ByRef MySL As EarthPressure.SoilLayer2, ByRef svEFF As Double, ByRef LatStress As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim _LatStress = (svEFF + LatStress) / 2
            Dim ErefReturn As Double
            If MySL.FrictionAngle > 0 Then
                ErefReturn = MySL.ElasticModulus * ((_LatStress + MyI.ConvC * MySL.Cohesion * cot(ToRadians(MySL.FrictionAngle))) / MySL.Pref) ^ MySL.ModulusExponent
            Else
                ErefReturn = MySL.ElasticModulus * ((_LatStress + MyI.ConvC * MySL.Cohesion * 0) / MySL.Pref) ^ MySL.ModulusExponent

            End If
            ' Floor at half the reference modulus, e.g. reference 10000 and computed 3000 gives
            ' 5000.
            ErefReturn = Math.Max(ErefReturn, 0.5 * MySL.ElasticModulus)
            Return ErefReturn
        End Function
        Function ReturnSettlementFromCcLog(ByRef svo As Double, ByRef q As Double, ByRef svp As Double, ByRef Ho As Double, ByRef Cce As Double) As Double
            ' Callers pass svp equal to svo, so the factor becomes log10(1 + q/svo).
            Return Cce * Ho * Math.Log10((svo + q) / svp)
        End Function
        Function EoedFromEref(ByRef E As Double, ByRef v As Double) As Double
            ' Same as E(1−v)/((1+v)(1−2v)), e.g. E 10000, v 0.3 gives about 13462.
            Return E / (1 - 2 * v ^ 2 / (1 - v))
        End Function
        Function CceFromEoed(ByRef svo As Double, ByRef Eoed As Double, ByRef q As Double) As Double
            ' With the same q and svo, ReturnSettlementFromCcLog then gives q·Ho/Eoed; svo of zero
            ' divides by zero.
            Return q / (Eoed * Math.Log10((svo + q) / svo))
        End Function

        ''' <summary>
        ''' Prescribes radial expansions Y in doubling steps, sums passive soil and encasement
        ''' pressure for each, and converts that into column vertical stress, load on the enlarged
        ''' area and shortening.
        ''' </summary>
        Function ColumnSettlementForStressPointRadialIncrease(ByRef MyN As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef c As StoneColumnCalculator.StoneColumn, ByRef iP As Integer, ByRef alphaE As Double,
                                                              ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MaxStress As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2)) As MOD_HelicalPileResults.PYresponse
            Dim py As New MOD_HelicalPileResults.PYresponse
            Dim ColumnSegmentNumberOfIncrements As Double = 20
            Dim MySL As EarthPressure.SoilLayer2 = STRP.SL(iP)
            Dim rGEO As Double = c.Diameter / 2 + 0.001 * c.Diameter
            Dim DrC As Double = c.Diameter / 2
            Dim MySoil As Double = 1
            Dim MySand As EarthPressure.SoilLayer2 = MySoils(c.Zone.GetSoilIndexAtStage(MyN, MySoil))
            Dim ka As Double = MODsoils.Rankine_Ka(MySand.FrictionAngle)
            Dim Ko As Double = MODsoils.Ko_nOCR(MySL)

            Dim dH As Double = 0
            Dim nZ As Integer = STRP.Z.GetUpperBound(0)
            If iP = 0 Then
                dH = (STRP.Z(0) - STRP.Z(1)) / 2
            ElseIf iP = nZ Then
                dH = (STRP.Z(nZ - 1) - STRP.Z(nZ)) / 2
            Else
                dH = (STRP.Z(iP - 1) - STRP.Z(iP + 1)) / 2
            End If
            Dim dsVOC As Double = 0
            Dim SVoc As Double = STRP.SVeff(iP)
            Dim SvOS As Double = STRP.SVeff(0)
            Dim J As Double = ReturnStoneColumnJ(c, MOD_3D_Project.Project3D)
            Dim OcrAreaC As Double = Math.PI * DrC ^ 2

            'Stone Column Values 

            Dim NumIncr As Double = 2
            ' Largest prescribed expansion is 15% of the encasement radius.
            Dim dsS As Double = rGEO * 0.15
            ' Spring length is DrC/alphaE or three times the depth below the top point, whichever
            ' is smaller.
            Dim dsSMAX As Double = Math.Min((1 / alphaE) * DrC, 3 * (STRP.Z(0) - STRP.Z(iP)))
            ' The loop takes the first point at least 16·rGEO below the top and caps SoS by its
            ' stress; with no such point SoS stays at the point's own stress.
            Dim dsSMAXso As Double = 8 * rGEO * 2
            Dim SoS As Double = STRP.SVeff(iP)
            Dim Zdummy As Double = 0
            For idummy As Integer = 0 To STRP.Z.GetUpperBound(0)
                Zdummy = STRP.Z(0) - STRP.Z(idummy)
                If Zdummy >= dsSMAXso Then
                    SoS = Math.Min(STRP.SVeff(idummy), STRP.SVeff(iP))
                    Exit For
                End If
            Next
            Dim Kp As Double = MODsoils.Rankine_Kp(MySL.FrictionAngle)
            ' Ultimate passive increase above at-rest, e.g. SoS 50, Kp 3, Ko 0.5, c 0 gives 125.
            Dim PBULT As Double = SoS * (Kp - Ko) + 2 * STRP.c(iP) * Math.Sqrt(Kp)
            ' Modulus at the at-rest stress state, scaled by the soil's EurRatio.
            Dim ERef As Double = ReturnERef(MySL, STRP.SVeff(iP), Ko * STRP.SVeff(iP), MyI) * MySL.EurRatio
            Dim eCrit As Double = 0.5 * PBULT / ERef

            ' Displacement scale for the passive response: half of ultimate over modulus, times
            ' spring length.
            Dim dsPassive As Double = dsSMAX * eCrit
            Dim Y As Double
            Dim dsSI As Double = 0
            Dim SIList As New List(Of Double)
            SIList.Add(0)
            ' Start step is 0.001·rGEO or 0.1·dsPassive, then doubles until reaching dsS; e.g.
            ' rGEO 0.3006 gives 0.0003 to 0.0385, eight steps plus the zero. The start must be
            ' positive for the doubling to reach dsS.
            dsSI = Math.Min(0.001 * rGEO, 0.1 * dsPassive)
            Do While dsSI < dsS
                SIList.Add(dsSI)
                dsSI *= NumIncr
            Loop
            ColumnSegmentNumberOfIncrements = SIList.Count - 1
            py.P = New Double(CInt(ColumnSegmentNumberOfIncrements)) {}
            py.y = New Double(CInt(ColumnSegmentNumberOfIncrements)) {}
            Dim PYPassive As New MOD_HelicalPileResults.PYresponse

            ' Passive spring with multiplier 4, RF 0.9 and length dsSMAX; OptCheckMax of −1 is
            ' nonzero, so the last displacement is at least 4·dsSMAX.
            SetPYresponse_PassiveSoilSpring(PYPassive, PBULT, Ko * SoS, ERef, 4.0, SoS, 0.9, dsSMAX, -1)
            Dim J0_10a As Double
            Dim J0_10b As Double
            Dim J0_10c As Double

            ' Cubic coefficients for encasement force against hoop strain.
            SetGeotextileTypicalPolyTypical(J, J0_10a, J0_10b, J0_10c)
            ' Value 1 selects the fitted cubic over the linear FgeoH.
            Dim SwitchAPBC As Integer = 1
            Dim NumberIncrInitial As Integer = py.P.GetUpperBound(0)
            STRP.FRADIAL(iP).P = New Double(NumberIncrInitial) {}
            STRP.FRADIAL(iP).y = New Double(NumberIncrInitial) {}
            For ii As Integer = 1 To CInt(ColumnSegmentNumberOfIncrements)
                Y = SIList(ii)
                Dim ISSTR As Double = CalculateSigmoidY(Y, PBULT, dsPassive)
                ISSTR = Math.Min(ISSTR, PBULT)
                ' Passive stress comes from PYPassive evaluated by ReturnPatY at expansion Y.
                ISSTR = PileAnalysisModule4.PileAnalyzer.ReturnPatY(PYPassive, Y)
                Dim f_rGEO As Double = FgeoH(J, Y, rGEO)
                If SwitchAPBC = 1 Then
                    ' Polynomial argument is hoop strain Y/rGEO.
                    f_rGEO = CDbl(PolyThirdOrderValue(Y / rGEO, J0_10a, J0_10b, J0_10c, 0))
                End If
                Dim deltas_r As Double = Delta_Sh_GEO(f_rGEO, rGEO) + ISSTR
                ' Radial stress the column must carry, turned into vertical stress by ka, e.g. 30
                ' with ka 0.333 gives 90.
                Dim deltas_SVC As Double = Delta_sVC(deltas_r, ka, dsVOC)
                ' Constant-volume shortening, e.g. DrC 0.3, Y 0.03, dH 1 gives 1 − 0.09/0.1089,
                ' about 0.174.
                Dim DeltaOCR As Double = dH - dH * (DrC ^ 2 / (DrC + Y) ^ 2)
                Dim E1 As Double = ReturnERef(MySand, STRP.SVeff(iP) + 0.5 * deltas_SVC, (0.5 * deltas_SVC + STRP.SVeff(iP)) * Ko, MyI)
                Dim Eoed1 As Double = EoedFromEref(E1, MySand.PoissonRatio)
                Dim cce As Double = CceFromEoed(STRP.SVeff(iP), Eoed1, 0.5 * deltas_SVC)
                ' Compression is computed on the height left after shortening and added to it.
                Dim deltaDrCce As Double = ReturnSettlementFromCcLog(STRP.SVeff(iP), deltas_SVC, STRP.SVeff(iP), dH - DeltaOCR, cce)
                DeltaOCR += deltaDrCce

                ' Stress times enlarged area π(DrC+Y)².
                py.P(ii) = deltas_SVC * OcrAreaC * ((DrC + Y) ^ 2 / DrC ^ 2)
                py.y(ii) = DeltaOCR * MyI.ConvLD
                STRP.FRADIAL(iP).P(ii) = py.P(ii)
                STRP.FRADIAL(iP).y(ii) = f_rGEO
            Next
            For i = py.P.GetUpperBound(0) To 1 Step -1
                If py.y(i) < 0 Then
                    Array_RemoveItem(py.y, i)
                    Array_RemoveItem(py.P, i)
                    Array_RemoveItem(STRP.FRADIAL(iP).y, i)
                    Array_RemoveItem(STRP.FRADIAL(iP).P, i)
                End If
            Next

            Return py
        End Function
        ''' <summary>
        ''' Logistic curve centred at x50/2 with slope 4/x50; at x 0 it already gives about
        ''' 0.119·YF.
        ''' </summary>
        Function CalculateSigmoidY(x As Double, ByRef YF As Double, ByRef x50 As Double) As Double
            Dim x0 = x50 / 2
            Dim k = 4 / x50
            Return YF / (1 + Math.Exp(-k * (x - x0)))
        End Function
        Private Sub SetPYresponse_PassiveSoilSpring(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef SigmaUltimate As Double, ByRef Sho As Double, ByRef E50 As Double, ByRef mPLastic As Double, ByRef sV As Double, ByRef myRF As Double, ByRef Lelement As Double, Optional OptCheckMax As Double = 1.0)
            'Purpose:Set PY curve for non residual state 

            Dim RFlimited As Double = Math.Max(Math.Min(1.0, myRF), 0.25)
            Dim deltaMAXStrain As Double = SigmaUltimate + Sho
            Dim ExponentialRecompressionStrain As Double = 1
            With PY
                ' PY is filled with 20 load points up to SigmaUltimate before displacements are
                ' set.
                PileAnalysisModule4.PileAnalyzer.PassPtoPYresponse(PY, SigmaUltimate, 20, 0.99, False, 1.0)
                Dim MaxIndex As Integer = .P.GetUpperBound(0)
                .P(0) = 0
                .y(0) = 0
                For i = 1 To MaxIndex - 1
                    ' Sho cancels, so deltaY equals the tabulated load.
                    Dim deltaY = .P(i) + Sho - Sho
                    Dim tempY = PileAnalysisModule4.PileAnalyzer.ExponentialModel_Strain(E50, RFlimited, deltaY, 0, deltaMAXStrain, ExponentialRecompressionStrain)
                    ' Strain from the exponential model, turned into displacement by element
                    ' length.
                    .y(i) = tempY * Lelement
                Next i
                ' Final point extends the last displacement by mPLastic at the ultimate load.
                .y(MaxIndex) = .y(MaxIndex - 1) * mPLastic
                If OptCheckMax <> 0 Then .y(MaxIndex) = Math.Max(.y(MaxIndex), Lelement * 4)
                .P(MaxIndex) = SigmaUltimate
            End With
        End Sub
        ''' <summary>
        ''' Typical encasement: force at strain 0.1 is J×0.1, with multipliers 1.25 at half that
        ''' strain and 1.4 at strain 0.2.
        ''' </summary>
        Sub SetGeotextileTypicalPolyTypical(ByRef J10 As Double, ByRef a As Double, ByRef b As Double, ByRef c As Double)
            SetGeotextileTypicalPolyBase(J10, 0.1, 1.25, 0.2, 1.4, a, b, c)
        End Sub
        Sub SetGeotextileTypicalPolyBase(ByRef j As Double, ByRef eJ As Double, ByRef m50 As Double, ByRef eRU As Double, ByRef mRU As Double, ByRef a As Double, ByRef b As Double, ByRef c As Double)
            'Fit third Order polynomial 
            Dim x(3) As Double
            Dim y(3) As Double
            ' Index 0 stays at the origin; e.g. J 1000 gives points (0.05, 62.5), (0.1, 100),
            ' (0.2, 280).
            x(1) = eJ / 2
            x(2) = eJ
            x(3) = eRU
            y(2) = j * eJ
            y(1) = j * x(1) * m50
            y(3) = j * x(3) * mRU
            FitThirdOrderPoly(x, y, a, b, c)

        End Sub
        ''' <summary>
        ''' Normal-equation sums for a·x³ + b·x² + c·x with no constant term.
        ''' </summary>
        Sub FitThirdOrderPoly(ByRef x() As Double, ByRef y() As Double, ByRef a1 As Double, ByRef b1 As Double, ByRef c1 As Double)
            Dim Sumxy(2, 2) As Double
            Dim SumY(2) As Double
            Dim i As Integer
            ' Only indices 0 to 2 enter the sums, and x(0) is zero so it adds nothing.
            For i = 0 To 2
                Sumxy(0, 0) += x(i) ^ 6
                Sumxy(0, 1) += x(i) ^ 5
                Sumxy(0, 2) += x(i) ^ 4
                Sumxy(1, 0) += x(i) ^ 5
                Sumxy(1, 1) += x(i) ^ 4
                Sumxy(1, 2) += x(i) ^ 3
                Sumxy(2, 0) += x(i) ^ 4
                Sumxy(2, 1) += x(i) ^ 3
                Sumxy(2, 2) += x(i) ^ 2
                SumY(0) += x(i) ^ 3 * y(i)
                SumY(1) += x(i) ^ 2 * y(i)
                SumY(2) += x(i) * y(i)
            Next i
            ' Each coefficient divides its row's right-hand sum by that row's diagonal entry.
            a1 = SumY(0) / Sumxy(0, 0)
            b1 = SumY(1) / Sumxy(1, 1)
            c1 = SumY(2) / Sumxy(2, 2)
        End Sub
        ''' <summary>
        ''' Mode 0 uses the column's own J; mode 1 looks up a geotextile by tag, falling back to the
        ''' stored J, or 1 when that is zero; any other mode returns the Double default 0.
        ''' </summary>
        Function ReturnStoneColumnJ(ByRef c As StoneColumnCalculator.StoneColumn, ByRef P3 As CountryLookup.ProjectModel) As Double
            Select Case c.J_MODE
                Case 0
                    ReturnStoneColumnJ = c.J
                Case 1
                    Dim _idx As Integer = ReinforcementLists.GeoTextile.ReturnIndexFromTag(c.GeosyntheticTag, P3.GeoTextiles)
                    If _idx < 0 Then
                        If c.J = 0 Then
                            ReturnStoneColumnJ = 1
                        Else
                            ReturnStoneColumnJ = c.J
                        End If
                    Else
                        ReturnStoneColumnJ = P3.GeoTextiles(_idx).J
                    End If
            End Select
        End Function

    End Class
End Module
