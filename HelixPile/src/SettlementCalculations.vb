''' <summary>
''' Builds load–displacement curves for stone-column sections at each depth of a stress point,
''' storing them in the point's PYpileSTR list and its FRADIAL arrays.
''' ColumnSettlementForStressPoints and its _DK variant choose the section for each depth and call
''' one of two per-depth builders. ColumnSettlementForStressPoint raises the vertical stress
''' increment in steps. For each step it solves a horizontal stress balance by secant iteration
''' through ReturnShDIFF, which chains a stress-dependent modulus, Estar, Delta_rc_Complete and
''' SigmaH_balanceDifference. ColumnSettlementForStressPointRadialIncrease instead steps through a
''' list of radial distances, taking stress from a passive soil spring and a fitted cubic in J; both
''' builders share the stiffness, log-law settlement and J helpers.
''' </summary>
Module SettlementCalculations

    Public Class ColumnSettlementCalculator
        Public Function ColumnSegmentElasticCurve(ByRef CL1 As EarthPressure.SoilLayer2, ByRef CL2 As EarthPressure.SoilLayer2, ByRef Mu As Double, ByRef Qw As Double, ByRef ColSec As StoneColumnCalculator.StoneColumn, ByRef ks As ProjectInfoHelper.ProjectInfo2, ByRef GeosynthJ As Double) As Double
            Dim K0 As Double = BinaryResources.GetDouble(11)
            Dim rf As Double = ColSec.Diameter / BinaryResources.GetDouble(11)


        End Function
        ''' <summary>
        ''' Algebraically Qc/Ec minus Delta_Rc, so Ec must be nonzero; for example Qc = 100, Ec = 50
        ''' and Delta_Rc = 0.5 give 2 - 0.5 = 1.5. The radial builder calls it with Ec set to Ka and
        ''' Delta_Rc set to a fixed resource value.
        ''' </summary>
        Public Function Delta_sVC(ByRef Qc As Double, ByRef Ec As Double, ByRef Delta_Rc As Double) As Double
            Return (Qc - Delta_Rc * Ec) / Ec
        End Function
        ''' <summary>
        ''' Equal to (Qs + Svc) * Ko; for example Qs = 10, Svc = 20 and Ko = 0.5 give 15. The main
        ''' builder passes sigmaVC, Ka and tf here, so Ka acts as the coefficient.
        ''' </summary>
        Public Function Delta_shc(ByRef Qs As Double, ByRef Ko As Double, ByRef Svc As Double) As Double
            Return Qs * Ko + Svc * Ko
        End Function

        ''' <summary>
        ''' Unlike Delta_shs's sibling Delta_shc, each stress gets its own coefficient; Qs = 10, Ko
        ''' = 0.5, qsVC = 20 and Kos = 0.4 give 5 + 8 = 13.
        ''' </summary>
        Public Function Delta_shs(ByRef Qs As Double, ByRef Ko As Double, ByRef qsVC As Double, ByRef Kos As Double) As Double
            Return Qs * Ko + qsVC * Kos
        End Function
        ''' <summary>
        ''' Linear in both J and Delta_rc; J = 1000, Delta_rc = 0.01 and Depth = 0.5 give 20. Both
        ''' builders pass lw as Depth, so lw must be nonzero.
        ''' </summary>
        Public Function GeometricHorizontalStress(ByRef J As Double, ByRef Delta_rc As Double, ByRef Depth As Double) As Double
            Return J * Delta_rc / Depth
        End Function

        ''' <summary>
        ''' Divides a second time by the same lw the builders pass to GeometricHorizontalStress, so
        ''' chaining the two gives J * Delta_rc / lw squared; 20 / 0.5 = 40 continues the example
        ''' above.
        ''' </summary>
        Public Function Delta_Sh_GEO(ByRef FGeoHc As Double, ByRef Depth As Double) As Double
            Return FGeoHc / Depth
        End Function
        ''' <summary>
        ''' The result is zero when the column-side increment exactly matches the soil-side
        ''' increment plus the geometric term, for example 15 - (10 + 5) = 0.
        ''' </summary>
        Public Function Delta_Sigma_hDiff(ByRef Delta_shc As Double, ByRef Delta_shs As Double, ByRef Delta_Sh_GEO As Double) As Double
            Return Delta_shc - (Delta_shs + Delta_Sh_GEO)
        End Function
        ''' <summary>
        ''' Linear in stress, with a factor set by r2/r1 and Finite, so r1 and Finite must be
        ''' nonzero; doubling stress doubles the result.
        ''' </summary>
        Public Function Delta_rc(ByRef r2 As Double, ByRef r1 As Double, ByRef Finite As Double, ByRef stress As Double) As Double
            Return r2 / r1 * (BinaryResources.GetDouble(9) / Finite - BinaryResources.GetDouble(9)) * stress
        End Function
        ''' <summary>
        ''' The result is linear in Eoed, so doubling Eoed doubles it. Callers pass a Poisson ratio
        ''' as Nu and Qw as Poisson; Poisson must be nonzero and Nu must not make any of the
        ''' divisors zero.
        ''' </summary>
        Public Function Estar(ByRef Nu As Double, ByRef Poisson As Double, ByRef Eoed As Double) As Double
            Return ((BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) - Nu) + BinaryResources.GetDouble(9) / ((BinaryResources.GetDouble(9) + Nu) * Poisson)) * (BinaryResources.GetDouble(9) + Nu) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Nu) * Eoed) / (BinaryResources.GetDouble(9) - Nu)
        End Function
        ''' <summary>
        ''' Multiplies the layer thickness DeltaDepth by a stress-over-stiffness term minus a
        ''' horizontal-stress correction. The main builder passes Sh as Sigma, Eoedsi2 as Hl, the
        ''' soil Poisson ratio as depth, the horizontal difference as Delta and DeltaEcref as r2, so
        ''' the names here don't match what arrives.
        ''' </summary>
        Public Function Settlement_S(ByRef Sigma As Double, ByRef Hl As Double, ByRef depth As Double, ByRef Delta As Double, ByRef DeltaDepth As Double, ByRef r2 As Double) As Double
            Return DeltaDepth * (Sigma / r2 - BinaryResources.GetDouble(11) / Hl * (depth / (BinaryResources.GetDouble(9) - depth)) * Delta)
        End Function
        ''' <summary>
        ''' Three-argument overload of Delta_rc, chosen by argument count; 0.3 + 0.05 - 0.3 gives
        ''' 0.05.
        ''' </summary>
        Public Function Delta_rc(ByRef r1 As Double, ByRef r2 As Double, ByRef r3 As Double) As Double
            Return r1 + r2 - r3
        End Function
        ''' <summary>
        ''' Power-law stiffness: Pa scaled by ((c + seffD * cot(PhiR)) / Po) raised to n. For
        ''' example, if the bracketed stress is 400, Po = 100 and n = 0.5, the factor is 2 and the
        ''' result is 2 * Pa.
        ''' </summary>
        Public Function Eoed_s(ByRef Pa As Double, ByRef Po As Double, ByRef c As Double, ByRef seffD As Double, ByRef PhiR As Double, ByRef n As Double)
            Return Pa * ((c + seffD * GeometryHelpers.cot(PhiR)) / Po) ^ n
        End Function

        ''' <summary>
        ''' Closed-form radial increment as numerator over denominator. ReturnShDIFF passes its
        ''' values positionally, so c receives Ka, r1 receives deltaSigma_VC, r2 receives
        ''' DeltaEcrefi2, eStar receives Qw, and the last argument carries the Estar value; the
        ''' parameter names don't describe those inputs.
        ''' </summary>
        Public Function Delta_rc_Complete(ByRef c As Double, ByRef r1 As Double, ByRef r2 As Double, ByRef eStar As Double, ByRef Finite As Double, ByRef Deltarc As Double, ByRef Seff As Double, ByRef Svgeo As Double, ByRef sigmaVC As Double, ByRef qs As Double, ByRef Delta_sigmaVC As Double, ByRef Ko As Double) As Double

            ' eStar and qs appear as divisors here, so a zero value in either makes the numerator
            ' non-finite.
            Dim numerator As Double = c * (r1 / eStar - r2 * (BinaryResources.GetDouble(9) - eStar) / eStar + Finite) - Seff * r2 - Svgeo * Deltarc + sigmaVC * (qs - Delta_sigmaVC) / (qs ^ BinaryResources.GetDouble(11))
            ' The denominator has two parts: Ko over a term built from eStar and Delta_sigmaVC,
            ' plus sigmaVC over a power of qs. Both must stay nonzero for the ratio on the next
            ' line to be finite.
            Dim denominator As Double = Ko / ((BinaryResources.GetDouble(9) / eStar - BinaryResources.GetDouble(9)) * Delta_sigmaVC) + sigmaVC / qs ^ BinaryResources.GetDouble(11)

            Delta_rc_Complete = numerator / denominator

        End Function
        ''' <summary>
        ''' Residual whose zero the secant loop in ColumnSettlementForStressPoint looks for.
        ''' ReturnShDIFF passes the soil Poisson ratio as c and Ka as r1, followed by the remaining
        ''' values positionally.
        ''' </summary>
        Public Function SigmaH_balanceDifference(ByRef Delta_rc As Double, ByRef c As Double, ByRef r1 As Double, ByRef Seff As Double, ByRef Svgeo As Double,
ByRef r2 As Double, ByRef eStar As Double, ByRef qs As Double, ByRef sigmaVC As Double, ByRef DeltaSigmaVC As Double, ByRef Ko As Double, ByRef Ks As Double, ByRef Sigma As Double, ByRef z As Double, ByRef h As Double, ByRef finite As Double) As Double
            ' Sigma, h, finite and the term with c in its divisor all appear as divisors; because
            ' c receives the Poisson ratio, that term depends on the Poisson ratio.
            Dim Settlement As Double = r2 / finite - BinaryResources.GetDouble(11) / h * (c / (BinaryResources.GetDouble(9) - c)) * (r1 * (Svgeo / eStar - (BinaryResources.GetDouble(9) - eStar) * r2 / eStar) + qs - Ko * r2 - DeltaSigmaVC * Seff + Ks * (Sigma - z) / (Sigma ^ BinaryResources.GetDouble(11)) - Ks * Delta_rc / (Sigma ^ BinaryResources.GetDouble(11)))
            ' balance depends only on z and Delta_rc. Note that only Delta_rc is raised to the
            ' power inside the parenthesis; z enters the denominator unpowered.
            Dim balance As Double = BinaryResources.GetDouble(9) - ((z ^ BinaryResources.GetDouble(11)) / (z + Delta_rc ^ BinaryResources.GetDouble(11)))

            Return Settlement - balance
        End Function
        ''' <summary>
        ''' Rebuilds stressPoint.PYResponsesS as one curve for sectionIndex followed by one per iz. The
        ''' callee also writes each point's data into stressPoint.PYResponsesAt.
        ''' </summary>
        Public Sub ColumnSettlementForStressPoints(ByRef ik As Integer, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef ld As ProjectInfoHelper.ProjectInfo2, ByRef QwVal As Double, ByRef Poisson As Double, ByRef lSoils As List(Of EarthPressure.SoilLayer2))

            ' Replaces any list left from an earlier call, so the curves always match the current
            ' stress point.
            stressPoint.PYpileSTR = New List(Of MOD_HelicalPileResults.PYresponse)
            ' The first curve uses the section at index sectionIndex with its own stored diameter;
            ' every curve that follows is appended in depth order.
            Dim sectionIndex As Integer = BinaryResources.GetInt(0)
            Dim ColSec As New StoneColumnCalculator.StoneColumn
            ColSec = CountryLookup.Project3D.StoneColumnSections(stressPoint.NHsectionID(sectionIndex))
            stressPoint.PYpileSTR.Add(ColumnSettlementForStressPoint(ik, stressPoint, ColSec, sectionIndex, QwVal, ld, Poisson, lSoils))

            ' Each depth index from the resource start to Z's upper bound adds one curve, so the
            ' list ends up one longer than the number of visited depths.
            For iz As Integer = BinaryResources.GetInt(0) To stressPoint.Z.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)

                Dim ColSec2 As New StoneColumnCalculator.StoneColumn
                ColSec2 = CountryLookup.Project3D.StoneColumnSections(stressPoint.NHsectionID(iz))
                ' The section's diameter is replaced with the point's value from stressPoint.i before
                ' the curve is computed.
                ColSec2.Diameter = stressPoint.D_Shaft(iz)
                ' Each curve also rewrites cl.FRADIAL for its depth index, so the values in
                ' FRADIAL come from whichever call for that index runs last.
                stressPoint.PYpileSTR.Add(ColumnSettlementForStressPoint(ik, stressPoint, ColSec2, iz, QwVal, ld, Poisson, lSoils))
            Next

        End Sub
        ''' <summary>
        ''' Same selection and ordering as ColumnSettlementForStressPoints, but each curve comes
        ''' from ColumnSettlementForStressPointRadialIncrease, which steps radial distance instead
        ''' of load.
        ''' </summary>
        Public Sub ColumnSettlementForStressPoints_DK(ByRef ik As Integer, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef ld As ProjectInfoHelper.ProjectInfo2, ByRef QwVal As Double, ByRef Poisson As Double, ByRef lSoils As List(Of EarthPressure.SoilLayer2))

            stressPoint.PYpileSTR = New List(Of MOD_HelicalPileResults.PYresponse)
            Dim sectionIndex As Integer = BinaryResources.GetInt(0)
            Dim ColSec As New StoneColumnCalculator.StoneColumn
            ColSec = CountryLookup.Project3D.StoneColumnSections(stressPoint.NHsectionID(sectionIndex))
            stressPoint.PYpileSTR.Add(ColumnSettlementForStressPointRadialIncrease(ik, stressPoint, ColSec, sectionIndex, QwVal, ld, Poisson, lSoils))

            For iz As Integer = BinaryResources.GetInt(0) To stressPoint.Z.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)

                Dim ColSec2 As New StoneColumnCalculator.StoneColumn
                ColSec2 = CountryLookup.Project3D.StoneColumnSections(stressPoint.NHsectionID(iz))
                ' The per-depth shaft diameter replaces the section's stored diameter before the
                ' builder derives R2 and lw from it.
                ColSec2.Diameter = stressPoint.D_Shaft(iz)
                stressPoint.PYpileSTR.Add(ColumnSettlementForStressPointRadialIncrease(ik, stressPoint, ColSec2, iz, QwVal, ld, Poisson, lSoils))
            Next

        End Sub
        ''' <summary>
        ''' Builds one curve for depth index cli by raising the vertical increment in nFinit-based
        ''' steps. Each step solves for Sh by secant iteration, then turns the converged values into
        ''' a load P and a displacement y. It also writes matching P values and geometric stresses
        ''' into cl.FRADIAL(cli).
        ''' </summary>
        Public Function ColumnSettlementForStressPoint(ByRef ik As Integer, ByRef cl As MOD_HelicalPileResults.StressPoint, ByRef Col As StoneColumnCalculator.StoneColumn, ByRef cli As Integer, ByRef Qw As Double, ByRef ld As ProjectInfoHelper.ProjectInfo2, ByRef Poisson As Double, ByRef lSoils As List(Of EarthPressure.SoilLayer2)) As MOD_HelicalPileResults.PYresponse
            ColumnSettlementForStressPoint = New MOD_HelicalPileResults.PYresponse

            ' Number of load steps; the arrays below are sized from it and the loop divides by it,
            ' so it must be nonzero.
            Dim nFinit As Double = BinaryResources.GetDouble(97)
            Dim Cloutm As EarthPressure.SoilLayer2 = cl.SL(cli)
            Dim lw As Double = Col.Diameter / BinaryResources.GetDouble(11) + BinaryResources.GetDouble(240) * Col.Diameter
            Dim R2 As Double = Col.Diameter / BinaryResources.GetDouble(11)

            ' Stiffness for the column material comes from the project soil list at the zone's
            ' soil index; soil at the point itself comes from cl.SL(cli).
            Dim ColSoil = lSoils(Col.Zone.GetSoilIndexAtStage(ik, BinaryResources.GetDouble(9)))

            Dim Ka As Double = EarthPressure.Rankine_Ka(ColSoil.FrictionAngle, CBool(BinaryResources.GetInt(1)))
            Dim KoColumnLoc As Double = EarthPressure.Ko_nOCR(Cloutm, BinaryResources.GetDouble(9))

            Dim Ko As Double = KoColumnLoc

            Dim Sh As Double = BinaryResources.GetDouble(8)

            ' P and y are sized together so that index m in the load loop addresses both.
            ReDim ColumnSettlementForStressPoint.P(CInt(nFinit) + BinaryResources.GetInt(0) - 1)
            ReDim ColumnSettlementForStressPoint.y(CInt(nFinit) + BinaryResources.GetInt(0) - 1)

            Dim deltaSigma_VC As Double = BinaryResources.GetDouble(8)

            Dim greek_nu As Double = BinaryResources.GetDouble(8)
            Dim lasted As Integer = cl.Z.GetUpperBound(BinaryResources.GetInt(1))

            ' greek_nu is a thickness taken from the depths next to cli. At the top and bottom
            ' only one neighbour exists, so one difference is used; inside, the previous depth is
            ' used.
            If cli = 0 Then
                greek_nu = (cl.Z(BinaryResources.GetInt(1)) - cl.Z(BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
            ElseIf cli = lasted Then
                greek_nu = (cl.Z(lasted - BinaryResources.GetInt(0)) - cl.Z(lasted)) / BinaryResources.GetDouble(11)
            Else
                greek_nu = (cl.Z(cli - BinaryResources.GetInt(0)) - cl.Z(cli) + BinaryResources.GetDouble(9)) / BinaryResources.GetDouble(11)
            End If

            If cli = BinaryResources.GetInt(28) Then
                cli = cli
            End If

            Dim tf As Double = BinaryResources.GetDouble(8)
            Dim sForTF As Double = BinaryResources.GetDouble(8)
            ' Effective vertical stress at this depth minus the value at index GetInt(1), passed
            ' on to ReturnShDIFF.
            Dim SigmaVSoilDelta As Double = cl.SVeff(cli) - cl.SVeff(BinaryResources.GetInt(1))

            ' J depends on the section's J_MODE; see ReturnStoneColumnJ.
            Dim J As Double = ReturnStoneColumnJ(Col, CountryLookup.Project3D)
            Dim DeltaSigmaCohesionEffect As Double = BinaryResources.GetDouble(16)
            Dim DeltaSigmaVCi As Double = BinaryResources.GetDouble(249)
            Dim sigmaHi As Double = BinaryResources.GetDouble(8)
            Dim sigmaHi1 As Double = BinaryResources.GetDouble(8)
            Dim Deltash As Double = BinaryResources.GetDouble(8)
            Dim DeltaEcRefi2 As Double = BinaryResources.GetDouble(8)
            Dim DeltaSigmaDiff As Double = BinaryResources.GetDouble(8)

            ' Depends only on R2 and converts the stress sigmaVC into the load P at the end of
            ' each step.
            Dim K0c As Double = BinaryResources.GetDouble(10) * (R2 ^ BinaryResources.GetDouble(11))
            Dim Eoedi2 As Double
            Dim Eoedsi2 As Double
            Dim EcRefPrev As Double
            Dim DeltaEcref As Double
            Dim DeltaRcPrev As Double
            Dim Delta_rc As Double
            Dim K0column As Integer = ColumnSettlementForStressPoint.P.GetUpperBound(BinaryResources.GetInt(1))
            ' Fresh FRADIAL arrays for this depth, sized from P's upper bound, are filled in step
            ' with P during the loop.
            cl.FRADIAL(cli).P = New Double(K0column + BinaryResources.GetInt(0) - 1) {}
            cl.FRADIAL(cli).y = New Double(K0column + BinaryResources.GetInt(0) - 1) {}
            Dim FgeoHc As Double

            Dim sigmaVC As Double
            Dim DeltaShGeo As Double
            Dim DeltaShc As Double
            Dim DeltaShs As Double
            Dim SigmaHD As Double
            Dim Sxe As Double
            Dim qi_inc As Double
            Dim DeltaSigmaH_Substraction As Double
            'Find y as function of P of each pile => computations correspond to pile segments.
            For m As Integer = BinaryResources.GetInt(0) To nFinit Step BinaryResources.GetInt(0)


                ' Linear ramp of the vertical increment: m = 0 gives zero, m = nFinit gives the
                ' full Poisson argument, and halfway gives half of it.
                deltaSigma_VC = Poisson * m / nFinit

                Sh = deltaSigma_VC * DeltaSigmaCohesionEffect
                DeltaEcRefi2 = Sh * BinaryResources.GetDouble(17)

                ' First point for the secant: through ByRef, this call also writes the Estar value
                ' into Eoedi2, the modulus into EcRefPrev and the radial increment into
                ' DeltaRcPrev. Those are the fallbacks used after the loop.
                sigmaHi1 = ReturnShDIFF(cl, cli, Cloutm, deltaSigma_VC, Ka, KoColumnLoc, Ko, DeltaEcRefi2, Qw, tf, sForTF, SigmaVSoilDelta, J,
                                      lw, R2, Eoedi2, EcRefPrev, DeltaRcPrev, ld)
                Deltash = sigmaHi1

                'Iteratively  find Delta_sigma_v and kappa0 by minimizing the sigmaH_balanceDifference
                sigmaHi = DeltaSigmaVCi * deltaSigma_VC * Ka

                ' Secant iteration on Sh, bounded by the loop count; sigmaHi, set just above from
                ' the current increment, is the tolerance.
                For iu As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(45) Step BinaryResources.GetInt(0)

                    ' The tolerance test is skipped on the starting iteration so that at least one
                    ' residual is computed at Sh.
                    If iu > BinaryResources.GetInt(1) AndAlso Math.Abs(Deltash) < sigmaHi Then
                        Exit For
                    End If

                    'Compute the sigmaH_balanceDifference for each deltaSigma_VC in order to find the
                    'transition from positive to negative state.

                    Deltash = ReturnShDIFF(cl, cli, Cloutm, deltaSigma_VC, Ka, KoColumnLoc, Ko, Sh, Qw, tf, sForTF, SigmaVSoilDelta, J,
                                      lw, R2, Eoedsi2, DeltaEcref, Delta_rc, ld)

                    ' If both secant abscissae are equal, the slope on the next line would divide
                    ' by zero, so the loop stops.
                    If DeltaEcRefi2 = Sh Then
                        Exit For
                    End If

                    ' Pick the next DeltaSigmaVC to calculate and use this slope.
                    DeltaSigmaDiff = (Deltash - sigmaHi1) / (Sh - DeltaEcRefi2)

                    'The next deltaSigma_VC point and sigmaH for DeltaSigmaH calc is the previous iteration.
                    DeltaEcRefi2 = Sh
                    ' The current point becomes the previous one, so the next slope uses the last
                    ' two residuals.
                    sigmaHi1 = Deltash

                    ' Secant step: moves Sh to where the straight line through the two residuals
                    ' crosses zero.
                    Sh = Sh - Deltash / DeltaSigmaDiff
                    ' Keeps Sh from reaching the effective vertical stress at the point by scaling
                    ' it down until the gap exceeds the threshold.
                    While cl.SVeff(cli) - Sh <= BinaryResources.GetDouble(8)
                        Sh *= BinaryResources.GetDouble(17)
                    End While
                    ' Saves this iteration's outputs; if the next residual is computed but a
                    ' result is non-positive, these values are restored after the loop.
                    Eoedi2 = Eoedsi2
                    EcRefPrev = DeltaEcref
                    DeltaRcPrev = Delta_rc

                Next

                ' Uses the Delta_rc left by the final secant iteration.
                FgeoHc = GeometricHorizontalStress(J, Delta_rc, lw)

                DeltaShGeo = Delta_Sh_GEO(FgeoHc, lw)
                ' Splits the applied increment using Qw, so Qw must be nonzero.
                sigmaVC = (deltaSigma_VC - Sh * (BinaryResources.GetDouble(9) - Qw)) / Qw
                DeltaShc = Delta_shc(sigmaVC, Ka, tf)
                DeltaShs = Delta_shs(Sh, KoColumnLoc, sForTF, Ko)

                DeltaSigmaH_Substraction = Delta_Sigma_hDiff(DeltaShc, DeltaShs, DeltaShGeo)
                SigmaHD = DeltaSigmaH_Substraction

                Dim qf As Double = BinaryResources.GetDouble(8)

                ' A non-positive modulus from the last iteration is replaced by the value saved
                ' one iteration earlier, so Settlement_S gets a usable divisor.
                If DeltaEcref <= qf Then
                    DeltaEcref = EcRefPrev
                End If

                If Eoedsi2 <= qf Then
                    Eoedsi2 = Eoedi2
                End If
                Sxe = Settlement_S(Sh, Eoedsi2, Cloutm.PoissonRatio, DeltaSigmaH_Substraction, greek_nu, DeltaEcref)
                ' Change in a power of the radius from R2 to R2 + Delta_rc, divided by the
                ' thickness greek_nu; it is zero when Delta_rc is zero.
                qi_inc = BinaryResources.GetDouble(10) * ((R2 + Delta_rc) ^ BinaryResources.GetDouble(11) - (R2 ^ BinaryResources.GetDouble(11))) / greek_nu


                ' Horizontal stress for ReturnERef's mean uses the same scaled increment as the
                ' vertical stress passed beside it.
                Dim AjKoSig As Double = (BinaryResources.GetDouble(17) * sigmaVC + cl.SVeff(cli)) * KoColumnLoc
                Dim ERefi As Double = ReturnERef(ColSoil, cl.SVeff(cli) + BinaryResources.GetDouble(17) * sigmaVC, AjKoSig, ld)
                Dim Eoedi As Double = EoedFromEref(ERefi, ColSoil.PoissonRatio)

                ' Back-calculates Cc so that the log law gives the same strain as Eoedi over this
                ' stress range; ReturnSettlementFromCcLog then turns it into a settlement over
                ' greek_nu.
                Dim Cc As Double = CceFromEoed(cl.SVeff(cli), Eoedi, BinaryResources.GetDouble(17) * sigmaVC)

                Dim Sy As Double = ReturnSettlementFromCcLog(cl.SVeff(cli), sigmaVC, cl.SVeff(cli), greek_nu, Cc)

                qi_inc += Sy

                ' P is the converged stress scaled by K0c.
                ColumnSettlementForStressPoint.P(m) = sigmaVC * K0c
                ColumnSettlementForStressPoint.y(m) = -Sxe * ld.Scale

                ' y takes the value from qi_inc and the log-law settlement, scaled by the
                ' project's Scale; this assignment is the one stored in y(m).
                ColumnSettlementForStressPoint.y(m) = qi_inc * ld.Scale
                ' FRADIAL shares P but stores the geometric horizontal stress instead of the
                ' displacement.
                cl.FRADIAL(cli).P(m) = ColumnSettlementForStressPoint.P(m)
                cl.FRADIAL(cli).y(m) = FgeoHc

            Next

            Dim pieI As Integer = ColumnSettlementForStressPoint.P.GetUpperBound(BinaryResources.GetInt(1))

            'Pile side displacement is zero at point of fixity (assumed at bottom of foundation) and Radial displacement growth from soil surface to cl load level
            'Note that if a socketed pile is considered the KoColumnLocfinit>0, as a result, at depth Kofinit*Delta_sigma_vc=Koinc*(sigmavc=0), so that Koinc=infinite.
            For k As Integer = pieI To BinaryResources.GetInt(0) Step -1
                ' Walks downward so that removing index k doesn't shift entries not yet visited.
                ' Each point whose y falls below the threshold is removed from all four arrays
                ' together, keeping them aligned.
                If ColumnSettlementForStressPoint.y(k) < BinaryResources.GetDouble(8) Then
                    GeometryHelpers.Array_RemoveItem(ColumnSettlementForStressPoint.y, k)
                    GeometryHelpers.Array_RemoveItem(ColumnSettlementForStressPoint.P, k)
                    GeometryHelpers.Array_RemoveItem(cl.FRADIAL(cli).y, k)
                    GeometryHelpers.Array_RemoveItem(cl.FRADIAL(cli).P, k)

                End If
            Next
        End Function
        ''' <summary>
        ''' Evaluates the horizontal balance residual for one trial state. It computes a
        ''' stress-dependent modulus at the mean vertical stress, converts it with Estar and solves
        ''' Delta_rc_Complete. It returns SigmaH_balanceDifference and, through ByRef, hands back
        ''' Eoeds, eStarHi and Delta_rc to the caller's variables.
        ''' </summary>
        Public Function ReturnShDIFF(ByRef cl As MOD_HelicalPileResults.StressPoint, ByRef cli As Integer, ByRef ColumnSoil As EarthPressure.SoilLayer2, ByRef deltaSigma_VC As Double, ByRef Ka As Double,
             ByRef Ko As Double, ByRef Kos As Double, ByRef DeltaEcrefi2 As Double, ByRef Qw As Double, ByRef Sh As Double, ByRef Deltash As Double,
             ByRef SigmaVSoilDelta As Double, ByRef J As Double, ByRef lw As Double, ByRef R2 As Double,
                                             ByRef eStarHi As Double, ByRef Eoeds As Double, ByRef Delta_rc As Double, ByRef licensed As ProjectInfoHelper.ProjectInfo2) As Double

            Dim SigmaAv As Double

            ' The mean stress adds a fraction of the trial increment to the current effective
            ' vertical stress.
            SigmaAv = cl.SVeff(cli) + DeltaEcrefi2 / BinaryResources.GetDouble(11)
            ' The cohesion term uses cot of the friction angle only when the angle exceeds the
            ' threshold; otherwise it is multiplied by a fixed resource value, which avoids cot of
            ' zero.
            If ColumnSoil.FrictionAngle > BinaryResources.GetDouble(8) Then
                Eoeds = ColumnSoil.Eoed * ((SigmaAv + licensed.Offset * ColumnSoil.Cohesion * GeometryHelpers.cot(GeometryHelpers.ToRadians(ColumnSoil.FrictionAngle))) / ColumnSoil.Pref) ^ ColumnSoil.ModulusExponent
            Else
                Eoeds = ColumnSoil.Eoed * ((SigmaAv + licensed.Offset * ColumnSoil.Cohesion * BinaryResources.GetDouble(8)) / ColumnSoil.Pref) ^ ColumnSoil.ModulusExponent

            End If
            ' Qw goes in as Estar's Poisson argument.
            eStarHi = Estar(ColumnSoil.PoissonRatio, Qw, Eoeds)

            Delta_rc = Delta_rc_Complete(Ka, deltaSigma_VC, DeltaEcrefi2, Qw, Sh, Deltash, Ko, Kos, J, lw, R2, eStarHi)

            ' The arguments are positional; see SigmaH_balanceDifference for how these values land
            ' in its parameters.
            ReturnShDIFF = SigmaH_balanceDifference(Delta_rc, ColumnSoil.PoissonRatio, Ka,
                SigmaVSoilDelta, deltaSigma_VC, DeltaEcrefi2, Qw, Sh, Deltash, Ko, Kos, J, lw, R2, eStarHi, Eoeds)

        End Function
        ''' <summary>
        ''' Same power law as ReturnShDIFF, but the mean comes from two given stresses. With Eoed =
        ''' 10000, a bracket of 200, Pref = 100 and an exponent of 0.5, the result is 10000 *
        ''' sqrt(2), about 14142.
        ''' </summary>
        Public Function ReturnEoedsRef(ByRef ColumnSoil As EarthPressure.SoilLayer2, ByRef SigmaV1 As Double, ByRef SigmaV2 As Double, ByRef lic As ProjectInfoHelper.ProjectInfo2) As Double

            Dim SigmaAv As Double = (SigmaV1 + SigmaV2) / BinaryResources.GetDouble(11)
            If ColumnSoil.FrictionAngle > BinaryResources.GetDouble(8) Then
                ReturnEoedsRef = ColumnSoil.Eoed * ((SigmaAv + lic.Offset * ColumnSoil.Cohesion * GeometryHelpers.cot(GeometryHelpers.ToRadians(ColumnSoil.FrictionAngle))) / ColumnSoil.Pref) ^ ColumnSoil.ModulusExponent
            Else
                ReturnEoedsRef = ColumnSoil.Eoed * ((SigmaAv + lic.Offset * ColumnSoil.Cohesion * BinaryResources.GetDouble(8)) / ColumnSoil.Pref) ^ ColumnSoil.ModulusExponent

            End If
        End Function
        ''' <summary>
        ''' Same stress-dependent law applied to ElasticModulus; the builders call it with a
        ''' vertical stress and a horizontal stress to form the mean.
        ''' </summary>
        Public Function ReturnERef(ByRef ColumnSoil As EarthPressure.SoilLayer2, ByRef SigmaV1 As Double, ByRef SigmaV2 As Double, ByRef lic As ProjectInfoHelper.ProjectInfo2) As Double

            Dim SigmaAv As Double = (SigmaV1 + SigmaV2) / BinaryResources.GetDouble(11)
            If ColumnSoil.FrictionAngle > BinaryResources.GetDouble(8) Then
                ReturnERef = ColumnSoil.ElasticModulus * ((SigmaAv + lic.Offset * ColumnSoil.Cohesion * GeometryHelpers.cot(GeometryHelpers.ToRadians(ColumnSoil.FrictionAngle))) / ColumnSoil.Pref) ^ ColumnSoil.ModulusExponent
            Else
                ReturnERef = ColumnSoil.ElasticModulus * ((SigmaAv + lic.Offset * ColumnSoil.Cohesion * BinaryResources.GetDouble(8)) / ColumnSoil.Pref) ^ ColumnSoil.ModulusExponent

            End If
            ' Floors the result at a fixed fraction of the base ElasticModulus, so low or negative
            ' mean stresses can't drive the stiffness lower.
            ReturnERef = Math.Max(ReturnERef, BinaryResources.GetDouble(17) * ColumnSoil.ElasticModulus)
        End Function
        ''' <summary>
        ''' Log-law settlement: for Cc = 0.1, a thickness of 2, an initial stress of 100, an
        ''' increment of 900 and a reference of 100, the result is 0.2 * log10(10) = 0.2. The ratio
        ''' inside the log must be positive.
        ''' </summary>
        Public Function ReturnSettlementFromCcLog(ByRef InitialStress As Double, ByRef deltaSigma_v As Double, ByRef DeltaSigmaV_c As Double, ByRef Thickness As Double, ByRef Cc As Double) As Double
            ReturnSettlementFromCcLog = Cc * Thickness * Math.Log10((InitialStress + deltaSigma_v) / DeltaSigmaV_c)
        End Function


        ''' <summary>
        ''' Converts a Young-type modulus into an oedometric one with a factor that depends only on
        ''' the Poisson ratio passed as the second argument.
        ''' </summary>
        Public Function EoedFromEref(ByRef EcRefi2 As Double, ByRef EcRefExp As Double) As Double
            Return EcRefi2 / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * (EcRefExp ^ BinaryResources.GetDouble(11)) / (BinaryResources.GetDouble(9) - EcRefExp))
        End Function
        ''' <summary>
        ''' The inverse of the log law: for Sig1 = 100, Sig2 = 900 and Eoed = 9000, log10(10) = 1
        ''' and Cc = 0.1. Sig1 must be nonzero and Eoed nonzero.
        ''' </summary>
        Public Function CceFromEoed(ByRef Sig1 As Double, ByRef Eoed As Double, ByRef Sig2 As Double) As Double
            Return Sig2 / (Eoed * Math.Log10((Sig1 + Sig2) / Sig1))
        End Function

        ''' <summary>
        ''' Builds one curve for depth index cli by stepping a radial distance aDepth through a
        ''' growing list, not by ramping load. Stress comes from a passive soil spring plus a cubic
        ''' in J, and displacement from a radial decay term plus log-law settlement. It writes P and
        ''' the geometric stress into cl.FRADIAL(cli).
        ''' </summary>
        Public Function ColumnSettlementForStressPointRadialIncrease(ByRef ik As Integer, ByRef cl As MOD_HelicalPileResults.StressPoint, ByRef Col As StoneColumnCalculator.StoneColumn,
         ByRef cli As Integer, ByRef Qw As Double, ByRef ld As ProjectInfoHelper.ProjectInfo2,
                                           ByRef Poisson As Double, ByRef lSoils As List(Of EarthPressure.SoilLayer2)) As MOD_HelicalPileResults.PYresponse
            ColumnSettlementForStressPointRadialIncrease = New MOD_HelicalPileResults.PYresponse

            ' This starting value is replaced by a count derived from lw_list before any array is
            ' sized.
            Dim nFinit As Double = BinaryResources.GetDouble(97)
            Dim Cloutm As EarthPressure.SoilLayer2 = cl.SL(cli)
            Dim lw As Double = Col.Diameter / BinaryResources.GetDouble(11) + BinaryResources.GetDouble(240) * Col.Diameter
            Dim R2 As Double = Col.Diameter / BinaryResources.GetDouble(11)
            Dim ColSoil = lSoils(Col.Zone.GetSoilIndexAtStage(ik, BinaryResources.GetDouble(9)))

            Dim Ka As Double = EarthPressure.Rankine_Ka(ColSoil.FrictionAngle, CBool(BinaryResources.GetInt(1)))
            Dim K0 As Double = EarthPressure.Ko_nOCR(Cloutm, BinaryResources.GetDouble(9))
            Dim OCR As Double = BinaryResources.GetDouble(8)

            Dim lasted As Integer = cl.Z.GetUpperBound(BinaryResources.GetInt(1))

            'Upper support inside limited zone.
            If cli = 0 Then
                ' OCR here holds a thickness from neighbouring depths, computed the same way as
                ' greek_nu in ColumnSettlementForStressPoint, and later scales sigmaHi1.
                OCR = (cl.Z(BinaryResources.GetInt(1)) - cl.Z(BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
                'Bottom support
            ElseIf cli = lasted Then
                OCR = (cl.Z(lasted - BinaryResources.GetInt(0)) - cl.Z(lasted)) / BinaryResources.GetDouble(11)
            Else
                'Inside.
                OCR = (cl.Z(cli - BinaryResources.GetInt(0)) - cl.Z(cli) + BinaryResources.GetDouble(9)) / BinaryResources.GetDouble(11)
            End If

            If cli = BinaryResources.GetInt(28) Then
                cli = cli
            End If

            Dim StoneColumnKs As Double = BinaryResources.GetDouble(8)
            Dim sig_v As Double = cl.SVeff(cli)
            Dim sig_vcli As Double = cl.SVeff(BinaryResources.GetInt(1))

            Dim J As Double = ReturnStoneColumnJ(Col, CountryLookup.Project3D)
            Dim K0c As Double = BinaryResources.GetDouble(10) * (R2 ^ BinaryResources.GetDouble(11))
            Dim lwGrowth As Double = BinaryResources.GetDouble(11)
            Dim lwLimit As Double = lw * BinaryResources.GetDouble(286)
            ' Radial limit is the smaller of a Qw-based multiple of R2 and a multiple of the depth
            ' below index GetInt(1).
            Dim yLimit As Double = Math.Min(BinaryResources.GetDouble(9) / Qw * R2, BinaryResources.GetDouble(43) * (cl.Z(BinaryResources.GetInt(1)) - cl.Z(cli)))
            ' Depth distance used in the scan below to find a reference vertical stress.
            Dim rmax_radial As Double = BinaryResources.GetDouble(93) * lw * BinaryResources.GetDouble(11)

            Dim isigmaVCU As Double = cl.SVeff(cli)
            Dim DeLdepth As Double = BinaryResources.GetDouble(8)

            lasted = cl.Z.GetUpperBound(BinaryResources.GetInt(1))
            ' Finds the first depth at least rmax_radial below index GetInt(1) and takes the
            ' smaller effective stress of that depth and this one. If none is that deep, isigmaVCU
            ' keeps SVeff(cli).
            For m As Integer = BinaryResources.GetInt(1) To lasted Step BinaryResources.GetInt(0)
                DeLdepth = cl.Z(BinaryResources.GetInt(1)) - cl.Z(m)

                If DeLdepth >= rmax_radial Then
                    isigmaVCU = Math.Min(cl.SVeff(m), cl.SVeff(cli))
                    Exit For
                End If
            Next
            Dim PhiRadians As Double = EarthPressure.Rankine_Kp(Cloutm.FrictionAngle, CBool(BinaryResources.GetInt(1)))
            ' PhiRadians holds the passive coefficient returned by Rankine_Kp, not an angle. The
            ' capacity is the stress times (Kp - K0) plus a cohesion term in sqrt(Kp).
            Dim DeltaSigmaCU As Double = isigmaVCU * (PhiRadians - K0) + BinaryResources.GetDouble(11) * cl.c(cli) * Math.Sqrt(PhiRadians)

            ' A reference stiffness at the point's at-rest state, scaled by the layer's EurRatio,
            ' becomes the eps50 passed to the passive spring.
            Dim eps50 As Double = ReturnERef(Cloutm, cl.SVeff(cli), cl.SVeff(cli) * K0, ld) * Cloutm.EurRatio
            Dim Stress2 As Double = BinaryResources.GetDouble(17) * DeltaSigmaCU / eps50
            ' Sastat is yLimit times a stress-to-stiffness ratio and sets the first radial step
            ' below.
            Dim Sastat As Double = yLimit * Stress2

            Dim lwe As Double = BinaryResources.GetDouble(8)
            Dim lw_list As New List(Of Double)
            lw_list.Add(BinaryResources.GetDouble(8))
            ' The list is the seed value, then lwe, lwe * g, lwe * g squared and so on, with g =
            ' lwGrowth, stopping before the first term at or above lwLimit.
            lwe = Math.Min(BinaryResources.GetDouble(240) * lw, BinaryResources.GetDouble(16) * Sastat)
            While lwe < lwLimit
                lw_list.Add(lwe)
                lwe = lwe * lwGrowth
            End While

            ' The step count follows the list length, so the load loop reads every list entry.
            nFinit = lw_list.Count - BinaryResources.GetInt(0)

            ReDim ColumnSettlementForStressPointRadialIncrease.P(CInt(nFinit) + BinaryResources.GetInt(0) - 1)
            ReDim ColumnSettlementForStressPointRadialIncrease.y(CInt(nFinit) + BinaryResources.GetInt(0) - 1)
            Dim PassiveResponse As New MOD_HelicalPileResults.PYresponse
            ' Builds a reference P-y spring whose capacity is DeltaSigmaCU and whose displacement
            ' scale is yLimit; the loop below reads stress from it at each aDepth.
            SetPYresponse_PassiveSoilSpring(PassiveResponse, DeltaSigmaCU, K0 * isigmaVCU, eps50, BinaryResources.GetDouble(15), isigmaVCU, BinaryResources.GetDouble(247), yLimit, BinaryResources.GetDouble(3))
            Dim aDepth As Double
            Dim p1 As Double
            Dim p2 As Double
            Dim p3 As Double
            ' Fits cubic coefficients p1..p3 from J once for this depth; they are reused at every
            ' radial step.
            Call SetGeotextileTypicalPolyTypical(J, p1, p2, p3)

            Dim Delta_shc As Double
            Dim Delta_shs As Double

            Dim deltaSigma_VC As Double
            Dim Sh As Double
            Dim DeltaEcRefi2 As Double

            Dim pit As Integer = BinaryResources.GetInt(0)
            Dim lastF As Integer = ColumnSettlementForStressPointRadialIncrease.P.GetUpperBound(BinaryResources.GetInt(1))
            cl.FRADIAL(cli).P = New Double(lastF + BinaryResources.GetInt(0) - 1) {}
            cl.FRADIAL(cli).y = New Double(lastF + BinaryResources.GetInt(0) - 1) {}
            Dim FGeoHc_Delta_rc As Double

            Dim pi As Double

            Dim Eoedi2 As Double

            For m As Integer = BinaryResources.GetInt(0) To nFinit Step BinaryResources.GetInt(0)

                aDepth = lw_list(m)

                'Find y as function of P of each pile => computations correspond to pile segments.

                pi = CalculateSigmoidY(aDepth, DeltaSigmaCU, Sastat)
                pi = Math.Min(pi, DeltaSigmaCU)
                ' The stress kept in pi is the value read off PassiveResponse at aDepth; the
                ' sigmoid value and its cap above are replaced by it.
                pi = PileAnalysisModule4.PileAnalyzer.ReturnPatY(PassiveResponse, aDepth)

                FGeoHc_Delta_rc = GeometricHorizontalStress(J, aDepth, lw)
                ' pit is set once and not changed, so this branch runs on every step. It replaces
                ' FGeoHc_Delta_rc with the cubic evaluated at aDepth / lw.
                If pit = BinaryResources.GetInt(0) Then
                    deltaSigma_VC = aDepth / lw
                    Sh = BinaryResources.GetDouble(8)
                    FGeoHc_Delta_rc = CDbl(GeometryHelpers.PolyThirdOrderValue(deltaSigma_VC, p1, p2, p3, Sh))
                End If

                ' The soil-side stress is the geometric part plus the spring stress; Delta_sVC
                ' then turns it into the column-side increment with Ka and StoneColumnKs.
                Delta_shs = Delta_Sh_GEO(FGeoHc_Delta_rc, lw) + pi

                'Settlement Calculations.
                Delta_shc = Delta_sVC(Delta_shs, Ka, StoneColumnKs)
                ' Radial decay term: it is zero when aDepth is zero, and its size otherwise is set
                ' by OCR and the ratio of powers of R2 and R2 + aDepth.
                Dim sigmaHi1 As Double = OCR - OCR * ((R2 ^ BinaryResources.GetDouble(11)) / ((R2 + aDepth) ^ BinaryResources.GetDouble(11)))

                ' Vertical and horizontal stresses at the point after the increment form the mean
                ' for ReturnERef.
                deltaSigma_VC = cl.SVeff(cli) + BinaryResources.GetDouble(17) * Delta_shc
                Sh = (BinaryResources.GetDouble(17) * Delta_shc + cl.SVeff(cli)) * K0

                DeltaEcRefi2 = ReturnERef(ColSoil, deltaSigma_VC, Sh, ld)
                Eoedi2 = EoedFromEref(DeltaEcRefi2, ColSoil.PoissonRatio)

                Dim Cc As Double = CceFromEoed(cl.SVeff(cli), Eoedi2, BinaryResources.GetDouble(17) * Delta_shc)

                ' Log-law settlement over the remaining thickness OCR - sigmaHi1 is added to the
                ' decay term to give the displacement.
                Dim Sy As Double = ReturnSettlementFromCcLog(cl.SVeff(cli), Delta_shc, cl.SVeff(cli), OCR - sigmaHi1, Cc)
                sigmaHi1 += Sy

                If sigmaHi1 > BinaryResources.GetDouble(234) * OCR Then
                    sigmaHi1 = sigmaHi1
                End If

                ' P scales the increment by K0c and by the growth of the radius power from R2 to
                ' R2 + aDepth.
                ColumnSettlementForStressPointRadialIncrease.P(m) = Delta_shc * K0c * ((R2 + aDepth) ^ BinaryResources.GetDouble(11) / (R2 ^ BinaryResources.GetDouble(11)))
                ColumnSettlementForStressPointRadialIncrease.y(m) = sigmaHi1 * ld.Scale

                cl.FRADIAL(cli).P(m) = ColumnSettlementForStressPointRadialIncrease.P(m)
                ' As in the load-ramp builder, FRADIAL pairs P with the geometric stress rather
                ' than with y.
                cl.FRADIAL(cli).y(m) = FGeoHc_Delta_rc


            Next

            Dim pieI As Integer = ColumnSettlementForStressPointRadialIncrease.P.GetUpperBound(BinaryResources.GetInt(1))

            'Pile side displacement is zero at point of fixity (assumed at bottom of foundation) and Radial displacement growth from soil surface to cl load level
            'Note that if a socketed pile is considered the KoColumnLocfinit>0, as a result, at depth Kofinit*Delta_sigma_vc=Koinc*(sigmavc=0), so that Koinc=infinite.
            For k As Integer = pieI To BinaryResources.GetInt(0) Step -1
                ' Removal runs from the top index down so that indices still to be visited stay
                ' valid, and it keeps all four arrays the same length.
                If ColumnSettlementForStressPointRadialIncrease.y(k) < BinaryResources.GetDouble(8) Then
                    GeometryHelpers.Array_RemoveItem(ColumnSettlementForStressPointRadialIncrease.y, k)
                    GeometryHelpers.Array_RemoveItem(ColumnSettlementForStressPointRadialIncrease.P, k)
                    GeometryHelpers.Array_RemoveItem(cl.FRADIAL(cli).y, k)
                    GeometryHelpers.Array_RemoveItem(cl.FRADIAL(cli).P, k)

                End If
            Next

        End Function


        ''' <summary>
        ''' Logistic curve in maxStress, centred on half of MaxRadialDisplacement with a slope set
        ''' by its inverse. At the centre the exponential equals 1; MaxRadialDisplacement must be
        ''' nonzero.
        ''' </summary>
        Public Function CalculateSigmoidY(ByVal maxStress As Double, ByRef TypicalEcRef As Double, ByRef MaxRadialDisplacement As Double) As Double
            Dim AsHalf As Double = MaxRadialDisplacement / BinaryResources.GetDouble(11)
            Dim shapeFactor As Double = BinaryResources.GetDouble(15) / MaxRadialDisplacement
            CalculateSigmoidY = TypicalEcRef / (BinaryResources.GetDouble(9) + Math.Exp(-shapeFactor * ((maxStress) - (AsHalf))))
        End Function


        ''' <summary>
        ''' Turns a capacity into a P-y curve. PassPtoPYresponse fills the P values, then the first
        ''' point is pinned to the origin, interior displacements come from ExponentialModel_Strain,
        ''' and the last point is set from its neighbour with P equal to pult.
        ''' </summary>
        Private Sub SetPYresponse_PassiveSoilSpring(ByRef Response As MOD_HelicalPileResults.PYresponse, ByRef ultimate_pult As Double, ByRef overburderK0Sigv As Double,
ByRef eps50 As Double, ByRef Stwo As Double, ByRef SigmaV As Double, ByRef MaterialPhiRad As Double, ByRef ultimate_y50 As Double, ByVal at_rest_ko As Double)
            'Using rankine.  Assuming pile is narrowed down to kosig'v(z) near the surface.

            Dim p As Double
            Dim RadialDisplacement As Double
            Dim pult As Double = ultimate_pult

            ' Clamps MaterialPhiRad between two resource bounds before it reaches the strain
            ' model.
            Dim MaxRadialDisplacement As Double = System.Math.Max(System.Math.Min(BinaryResources.GetDouble(9), MaterialPhiRad), BinaryResources.GetDouble(1))
            Dim Deltasigma As Double = pult + overburderK0Sigv
            Dim maxsigma As Double = BinaryResources.GetDouble(9)

            'Calculate P-y response of soil using geometry coefficients for sloping ground line.
            'Divide the z layers such that the Gin depth is the first layer top.  Then each depth is from the previous (finit) * delta z.
            'Ensure that the zero displacement always corresponds to P(0)

            PileAnalysisModule4.PileAnalyzer.PassPtoPYresponse(Response, ultimate_pult, BinaryResources.GetInt(42), BinaryResources.GetDouble(478), CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))

            ' The first point is set to zero after PassPtoPYresponse runs, so the curve starts at
            ' the origin.
            Dim soil_lastF As Integer = Response.P.GetUpperBound(BinaryResources.GetInt(1))
            Response.P(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            Response.y(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)

            ' Interior points only: the first is pinned above and the last is set after the loop.
            For i3 As Integer = BinaryResources.GetInt(0) To soil_lastF - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                p = Response.P(i3)
                ' The overburden term is added and then subtracted, so the strain model receives p
                ' itself.
                RadialDisplacement = PileAnalysisModule4.PileAnalyzer.ExponentialModel_Strain(eps50, MaxRadialDisplacement, p + overburderK0Sigv - overburderK0Sigv, BinaryResources.GetDouble(8), Deltasigma, maxsigma)

                Response.y(i3) = RadialDisplacement * ultimate_y50

            Next

            ' The last displacement is the one before it times Stwo, which extends the curve
            ' beyond the final interior point.
            Response.y(soil_lastF) = Response.y(soil_lastF - BinaryResources.GetInt(0)) * Stwo

            ' When at_rest_ko equals the threshold value, the final displacement is raised to at
            ' least a multiple of ultimate_y50.
            If If(at_rest_ko = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                Response.y(soil_lastF) = Math.Max(Response.y(soil_lastF), ultimate_y50 * BinaryResources.GetDouble(15))
            End If

            Response.P(soil_lastF) = pult

        End Sub
        ''' <summary>
        ''' Uses fixed resource sample positions and ratios, so the cubic depends only on the Polym
        ''' (J) argument.
        ''' </summary>
        Public Sub SetGeotextileTypicalPolyTypical(ByRef Polym As Double, ByRef p1 As Double, ByRef p2 As Double, ByRef p3 As Double)

            SetGeotextileTypicalPolyBase(Polym, BinaryResources.GetDouble(16), BinaryResources.GetDouble(50), BinaryResources.GetDouble(82), BinaryResources.GetDouble(52), p1, p2, p3)

        End Sub
        ''' <summary>
        ''' Fills three sample positions and responses, each response proportional to Joint, then
        ''' fits the cubic. Doubling Joint doubles every response and therefore every fitted
        ''' coefficient.
        ''' </summary>
        Public Sub SetGeotextileTypicalPolyBase(ByRef Joint As Double, ByRef Sxe1 As Double, ByRef sxe2 As Double, ByRef Sxe3 As Double, ByRef DepthResponseXpoint As Double, ByRef p1 As Double, ByRef p2 As Double, ByRef p3 As Double)


            Dim depthz(BinaryResources.GetInt(15) - 1) As Double
            Dim DepthXresponse(BinaryResources.GetInt(15) - 1) As Double

            ' Only three slots of each array are filled; the fit below reads them through its own
            ' resource indices.
            depthz(BinaryResources.GetInt(0)) = Sxe1 * BinaryResources.GetDouble(17)
            depthz(BinaryResources.GetInt(3)) = Sxe1
            depthz(BinaryResources.GetInt(2)) = Sxe3

            DepthXresponse(BinaryResources.GetInt(3)) = Joint * Sxe1
            DepthXresponse(BinaryResources.GetInt(0)) = Joint * depthz(BinaryResources.GetInt(0)) * sxe2
            DepthXresponse(BinaryResources.GetInt(2)) = Joint * depthz(BinaryResources.GetInt(2)) * DepthResponseXpoint

            ' p1..p3 come back through ByRef.
            FitThirdOrderPoly(depthz, DepthXresponse, p1, p2, p3)


        End Sub

        ''' <summary>
        ''' Sums powers of x and products x-power times y over the sample indices into a 3x3 matrix
        ''' and a vector. Each coefficient is its own right-hand sum divided by the matching
        ''' diagonal sum.
        ''' </summary>
        Public Sub FitThirdOrderPoly(ByRef x() As Double, ByRef y() As Double, ByRef p1 As Double, ByRef p2 As Double, ByRef p3 As Double)
            Dim matrix(BinaryResources.GetInt(2) - 1, BinaryResources.GetInt(2) - 1) As Double
            Dim vector(BinaryResources.GetInt(2) - 1) As Double

            For n As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                matrix(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) += (x(n) ^ BinaryResources.GetDouble(92))
                matrix(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) += (x(n) ^ BinaryResources.GetDouble(60))
                matrix(BinaryResources.GetInt(1), BinaryResources.GetInt(3)) += (x(n) ^ BinaryResources.GetDouble(15))
                matrix(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) += (x(n) ^ BinaryResources.GetDouble(60))
                matrix(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) += (x(n) ^ BinaryResources.GetDouble(15))
                matrix(BinaryResources.GetInt(0), BinaryResources.GetInt(3)) += (x(n) ^ BinaryResources.GetDouble(43))
                matrix(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) += (x(n) ^ BinaryResources.GetDouble(15))
                matrix(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) += (x(n) ^ BinaryResources.GetDouble(43))
                matrix(BinaryResources.GetInt(3), BinaryResources.GetInt(3)) += (x(n) ^ BinaryResources.GetDouble(11))
                vector(BinaryResources.GetInt(1)) += (x(n) ^ BinaryResources.GetDouble(43)) * y(n)
                vector(BinaryResources.GetInt(0)) += (x(n) ^ BinaryResources.GetDouble(11)) * y(n)
                vector(BinaryResources.GetInt(3)) += (x(n)) * y(n)
            Next

            ' Each coefficient is a plain ratio of sums, so a zero diagonal sum (for example all
            ' sample x at zero) makes it non-finite.
            p1 = vector(BinaryResources.GetInt(1)) / matrix(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            p2 = vector(BinaryResources.GetInt(0)) / matrix(BinaryResources.GetInt(0), BinaryResources.GetInt(0))
            p3 = vector(BinaryResources.GetInt(3)) / matrix(BinaryResources.GetInt(3), BinaryResources.GetInt(3))

        End Sub

        ''' <summary>
        ''' Chooses the reinforcement stiffness J by J_MODE. Any mode not listed leaves the result
        ''' at the Double default of zero.
        ''' </summary>
        Public Function ReturnStoneColumnJ(ByRef Col As StoneColumnCalculator.StoneColumn, ByRef project As CountryLookup.ProjectModel) As Double
            Select Case Col.J_MODE


                ' Mode 0 uses the section's Area directly as J.
                Case 0
                    ReturnStoneColumnJ = Col.Area

                Case BinaryResources.GetInt(0)
                    Dim index As Integer = ReinforcementLists.GeoTextile.ReturnIndexFromTag(Col.GeosyntheticTag, project.GeoTextiles)
                    ' If the tag isn't found, Area is used, or a resource value when Area equals
                    ' the threshold, so J isn't taken from a zero area.
                    If index < BinaryResources.GetInt(1) Then
                        If Col.Area = BinaryResources.GetDouble(8) Then
                            ReturnStoneColumnJ = BinaryResources.GetDouble(9)
                        Else
                            ReturnStoneColumnJ = Col.Area
                        End If
                    Else
                        ' A found geotextile supplies its own J from the project's list.
                        ReturnStoneColumnJ = project.GeoTextiles(index).J
                    End If

            End Select
        End Function
    End Class

End Module
