''' <summary>
''' Computes rock shear strength, and an equivalent friction angle and cohesion, for a layer under a
''' given normal stress. The model is chosen by the layer's RockStrengthModel code minus GetInt(0).
''' Model 0 uses a closed-form curve built from factorH and ComputeFrictionAngleEq17. Models 1 and 2
''' derive curve parameters from the geological strength index, and model 2 also from disturbance.
''' They then solve for s3 with the fixed-point loop in return_s3 and turn it into shear stress with
''' return_tFromS3, falling back to the closed form when the loop yields NaN. Every numeric constant
''' is read from BinaryResources by index.
''' </summary>
Module RockShearModels

    Public Class ShearStrength
        ''' <summary>
        ''' Unpacks a layer into ReturnShearStrengthBase. RockQu serves as intact strength, and
        ''' DilationAngle and FactorJ travel as the two interaction coefficients, which only model 0
        ''' reads.
        ''' </summary>
        Public Shared Function ReturnShearStrength(ByRef a As EarthPressure.SoilLayer2, ByRef normalStress As Double) As Double
            Return ReturnShearStrengthBase(a.RockQu, a.DilationAngle, a.FactorJ, normalStress,
                                            a.GeologicalStrengthIndex, a.RockStrengthModel, a.HoekBrownMi, a.HoekBrownDisturbance)
        End Function

        Public Shared Function ReturnShearStrengthBase(ByRef rockIntactUCS As Double, ByRef rockInteractionCoeffc1 As Double,
                                                ByRef rockInteractionCoeffc2 As Double, ByRef normalStress As Double,
                                                ByRef rockGoodness As Double, ByRef RockStrengthModel As Integer,
                                                ByRef LithologyConstant_mi As Double, ByRef rockDisturbanceFactor As Double) As Double

            ' Case 0 matches a stored code equal to GetInt(0), and case 1 matches the code one
            ' above it. Any code outside cases 0 to 2 returns GetDouble(8) without computing.
            Select Case RockStrengthModel - BinaryResources.GetInt(0)
                Case 0
                    Return ReturnShearStrengthAlternate(rockIntactUCS, rockInteractionCoeffc1, rockInteractionCoeffc2, normalStress)
                Case 1
                    Dim CLmax As Double = BinaryResources.GetDouble(134)
                    ' Model 1 splits on rockGoodness against GetDouble(288). Above it, gamma_r
                    ' grows exponentially with rockGoodness and the exponent is fixed at
                    ' GetDouble(17). At or exactly on the threshold, gamma_r is GetDouble(8) and
                    ' the exponent alpa falls linearly as rockGoodness rises. msb has the same
                    ' formula in both branches.
                    If rockGoodness > BinaryResources.GetDouble(288) Then
                        Dim gamma_r As Double = Math.Exp((rockGoodness - BinaryResources.GetDouble(88)) / BinaryResources.GetDouble(690))
                        Dim msb As Double = LithologyConstant_mi * Math.Exp((rockGoodness - BinaryResources.GetDouble(88)) / BinaryResources.GetDouble(367))
                        Dim sfunct As Double = ReturnShearStrengthIteration(rockIntactUCS, normalStress,
                                                                                                 BinaryResources.GetDouble(17),
                                                                                                 msb,
                                                                                                 gamma_r, CLmax)
                        ' The iteration raises (msb·s3/UCS + gamma_r) to the power alpa, which
                        ' gives NaN for a negative base unless alpa is whole. The closed-form
                        ' curve then stands in, with msb and gamma_r as its two coefficients.
                        If Double.IsNaN(sfunct) Then
                            sfunct = ReturnShearStrengthAlternate(rockIntactUCS, msb, gamma_r, normalStress)
                        End If
                        Return sfunct
                    Else
                        Dim gamma_r As Double = BinaryResources.GetDouble(8)
                        Dim msb As Double = LithologyConstant_mi * Math.Exp((rockGoodness - BinaryResources.GetDouble(88)) / BinaryResources.GetDouble(367))
                        Dim alpa As Double = (BinaryResources.GetDouble(58) - rockGoodness / BinaryResources.GetDouble(137))
                        Dim sfunct As Double = ReturnShearStrengthIteration(rockIntactUCS, normalStress,
                                                                                                alpa,
                                                                                                msb,
                                                                                                gamma_r, CLmax)
                        If Double.IsNaN(sfunct) Then
                            sfunct = ReturnShearStrengthAlternate(rockIntactUCS, msb, gamma_r, normalStress)
                            ' The above-threshold branch has no such step because its exponent is
                            ' GetDouble(17) itself, so the ratio would be one.
                            sfunct = sfunct ^ (alpa / BinaryResources.GetDouble(17))
                        End If
                        Return sfunct
                    End If

                Case 2
                    Dim CLmax As Double = BinaryResources.GetDouble(134)
                    ' All three curve parameters come from rockGoodness and disturbance through
                    ' the ComputeHoekBrown helpers. The solve-and-fallback path is then the same
                    ' as the low-index branch of model 1.
                    Dim msb As Double = ComputeHoekBrownMb(rockGoodness, rockDisturbanceFactor, LithologyConstant_mi)
                    Dim gamma_r As Double = ComputeHoekBrownS(rockGoodness, rockDisturbanceFactor)
                    Dim alpa As Double = ComputeHoekBrownA(rockGoodness)
                    Dim sfunct As Double = ReturnShearStrengthIteration(rockIntactUCS, normalStress,
                                                                                             alpa,
                                                                                             msb,
                                                                                             gamma_r, CLmax)
                    If Double.IsNaN(sfunct) Then
                        sfunct = ReturnShearStrengthAlternate(rockIntactUCS, msb, gamma_r, normalStress)
                        sfunct = sfunct ^ (alpa / BinaryResources.GetDouble(17))
                    End If
                    Return sfunct

                Case Else
                    Return BinaryResources.GetDouble(8)

            End Select

        End Function
        ''' <summary>
        ''' Floors normalStress at GetDouble(8) and builds h with factorH. beta is an arctangent of
        ''' GetDouble(9) over sqrt(h^GetDouble(43) − GetDouble(9)), and the angle comes from
        ''' ComputeFrictionAngleEq17. The result is (GetDouble(9)/tan φ − cos
        ''' φ)·c1·UCS/GetDouble(93), floored at GetDouble(8). A negative value under either square
        ''' root gives NaN, and Math.Max returns NaN rather than the floor.
        ''' </summary>
        Public Shared Function ReturnShearStrengthAlternate(ByRef rockIntactUCS As Double, ByRef rockInteractionCoeffc1 As Double, ByRef rockInteractionCoeffc2 As Double, ByRef normalStress As Double) As Double
            Dim h4Factor As Double = factorH(Math.Max(normalStress, BinaryResources.GetDouble(8)), rockInteractionCoeffc1, rockInteractionCoeffc2, rockIntactUCS)
            Dim betaMinimizationFunction As Double = (BinaryResources.GetDouble(12) + Math.Atan(BinaryResources.GetDouble(9) / Math.Sqrt(h4Factor ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(9)))) / BinaryResources.GetDouble(43)
            Dim PHIi As Double = ComputeFrictionAngleEq17(h4Factor, betaMinimizationFunction)
            Return Math.Max((BinaryResources.GetDouble(9) / Math.Tan(PHIi) - Math.Cos(PHIi)) * rockInteractionCoeffc1 * rockIntactUCS / BinaryResources.GetDouble(93), BinaryResources.GetDouble(8))
        End Function


        ''' <summary>
        ''' Repeats the first two steps of ReturnShearStrengthAlternate and returns the angle in
        ''' radians, as Math.Atan gives it. SetFrictionAndCohesion relies on the two methods sharing
        ''' h and beta, so a change to either formula must be made in both.
        ''' </summary>
        Public Shared Function ReturnInstantFriction(ByRef rockIntactUCS As Double, ByRef rockInteractionCoeffc1 As Double, ByRef rockInteractionCoeffc2 As Double, ByRef normalStress As Double) As Double
            Dim h4Factor As Double = factorH(Math.Max(normalStress, BinaryResources.GetDouble(8)), rockInteractionCoeffc1, rockInteractionCoeffc2, rockIntactUCS)
            Dim betaMinimizationFunction As Double = (BinaryResources.GetDouble(12) + Math.Atan(BinaryResources.GetDouble(9) / Math.Sqrt(h4Factor ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(9)))) / BinaryResources.GetDouble(43)
            Return ComputeFrictionAngleEq17(h4Factor, betaMinimizationFunction)
        End Function

        ''' <summary>
        ''' h rises linearly with normal stress: GetDouble(9) + GetDouble(487)·(c1·σn +
        ''' c2·UCS)/(GetDouble(43)·c1²·UCS). A zero c1 or UCS divides by zero, and the infinity or
        ''' NaN reaches every caller.
        ''' </summary>
        Public Shared Function factorH(ByRef normalStress As Double, ByRef rockInteractionCoeffc1 As Double,
                                       ByRef rockInteractionCoeffc2 As Double, ByRef rockIntactUCS As Double) As Double
            Return BinaryResources.GetDouble(9) + BinaryResources.GetDouble(487) * (rockInteractionCoeffc1 * normalStress + rockInteractionCoeffc2 * rockIntactUCS) / (BinaryResources.GetDouble(43) * rockInteractionCoeffc1 * rockInteractionCoeffc1 * rockIntactUCS)
        End Function

        ''' <summary>
        ''' sinfactr adds an arcsine term to a constant and is passed through
        ''' GeometryHelpers.ToRadians before the cosine. Math.Asin gives NaN when h^GetDouble(391)
        ''' lies outside [−1, 1], and the whole result is then NaN.
        ''' </summary>
        Public Shared Function ComputeFrictionAngle(ByRef h3AVAragefactor As Double) As Double
            Dim sqrtfacotr As Double = BinaryResources.GetDouble(15) * h3AVAragefactor
            Dim sinfactr As Double = BinaryResources.GetDouble(195)
            sinfactr += BinaryResources.GetDouble(429) * Math.Asin(h3AVAragefactor ^ BinaryResources.GetDouble(391))
            Return Math.Atan(Math.Sqrt(sqrtfacotr * Math.Cos(GeometryHelpers.ToRadians(sinfactr)) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(9)))
        End Function


        ''' <summary>
        ''' The cosine of beta is raised to GetDouble(11) and scaled by GetDouble(15)·h. If the
        ''' radicand is negative, Math.Sqrt and therefore the angle are NaN.
        ''' </summary>
        Public Shared Function ComputeFrictionAngleEq17(ByRef h4Factor As Double, ByRef betaMinimizationFunction As Double) As Double
            Return Math.Atan(BinaryResources.GetDouble(9) / Math.Sqrt(BinaryResources.GetDouble(15) * h4Factor * Math.Cos(betaMinimizationFunction) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(9)))
        End Function
        ''' <summary>
        ''' Linearises the strength curve at normalStress. Friction is the angle from
        ''' ReturnInstantFriction, and cohesion is the ReturnShearStrengthBase strength minus
        ''' σn·tan(friction), floored at GetDouble(8). Intact strength is RockQu/S_Co, so a zero
        ''' S_Co gives infinity. There is no Case Else, so for other model codes both ByRef outputs
        ''' keep the caller's values.
        ''' </summary>
        Public Shared Sub SetFrictionAndCohesion(ByRef a As EarthPressure.SoilLayer2, ByRef normalStress As Double,
                                          ByRef S_Co As Double,
                                          ByRef InstantFriction As Double, ByRef InstantCohesion As Double)

            Select Case a.RockStrengthModel - BinaryResources.GetInt(0)
                Case 0
                    Dim relfacbybasicr As Double = a.RockQu / S_Co
                    InstantFriction = ReturnInstantFriction(relfacbybasicr, a.DilationAngle, a.FactorJ, normalStress)
                    InstantCohesion = ReturnShearStrengthBase(relfacbybasicr, a.DilationAngle, a.FactorJ, normalStress,
                                                                  a.GeologicalStrengthIndex, a.RockStrengthModel, a.HoekBrownMi, a.HoekBrownDisturbance)
                    InstantCohesion -= normalStress * Math.Tan(InstantFriction)
                    InstantCohesion = Math.Max(InstantCohesion, BinaryResources.GetDouble(8))
                Case 1
                    Dim relfacbybasicr As Double = a.RockQu / S_Co
                    Dim gamma_resf As Double
                    Dim mbf As Double
                    If a.GeologicalStrengthIndex > BinaryResources.GetDouble(288) Then
                        gamma_resf = Math.Exp((a.GeologicalStrengthIndex - BinaryResources.GetDouble(88)) / BinaryResources.GetDouble(690))
                        mbf = a.HoekBrownMi * Math.Exp((a.GeologicalStrengthIndex - BinaryResources.GetDouble(88)) / BinaryResources.GetDouble(367))
                    Else
                        gamma_resf = BinaryResources.GetDouble(8)
                        mbf = a.HoekBrownMi * Math.Exp((a.GeologicalStrengthIndex - BinaryResources.GetDouble(88)) / BinaryResources.GetDouble(367))
                    End If
                    InstantFriction = ReturnInstantFriction(relfacbybasicr, mbf, gamma_resf, normalStress)
                    ' Friction uses the mbf and gamma_resf computed above, while
                    ' ReturnShearStrengthBase recomputes its own parameters from the same layer
                    ' fields and so takes the same threshold branch.
                    InstantCohesion = ReturnShearStrengthBase(relfacbybasicr, a.DilationAngle, a.FactorJ, normalStress,
                                                              a.GeologicalStrengthIndex, a.RockStrengthModel, a.HoekBrownMi, a.HoekBrownDisturbance)
                    InstantCohesion -= normalStress * Math.Tan(InstantFriction)
                    InstantCohesion = Math.Max(InstantCohesion, BinaryResources.GetDouble(8))
                Case 2
                    Dim relfacbybasicr As Double = a.RockQu / S_Co
                    Dim mbf As Double = ComputeHoekBrownMb(a.GeologicalStrengthIndex, a.HoekBrownDisturbance, a.HoekBrownMi)
                    Dim gammaf As Double = ComputeHoekBrownS(a.GeologicalStrengthIndex, a.HoekBrownDisturbance)
                    InstantFriction = ReturnInstantFriction(relfacbybasicr, mbf, gammaf, normalStress)
                    InstantCohesion = ReturnShearStrengthBase(relfacbybasicr, a.DilationAngle, a.FactorJ, normalStress,
                     a.GeologicalStrengthIndex, a.RockStrengthModel, a.HoekBrownMi, a.HoekBrownDisturbance)
                    InstantCohesion -= normalStress * Math.Tan(InstantFriction)
                    InstantCohesion = Math.Max(InstantCohesion, BinaryResources.GetDouble(8))
            End Select

        End Sub

        ''' <summary>
        ''' mi times exp((rockGoodness − GetDouble(88))/(GetDouble(367) − GetDouble(368)·D)). With D
        ''' = 0 the denominator is GetDouble(367), giving exactly the msb that model 1 uses.
        ''' </summary>
        Public Shared Function ComputeHoekBrownMb(ByRef rockGoodness As Double, ByRef rockDisturbance As Double, ByRef LithologyConstant_mi As Double) As Double
            Return LithologyConstant_mi * Math.Exp((rockGoodness - BinaryResources.GetDouble(88)) / (BinaryResources.GetDouble(367) - BinaryResources.GetDouble(368) * rockDisturbance))

        End Function

        ''' <summary>
        ''' With disturbance 0 the denominator is GetDouble(690), matching model 1's gamma_r above
        ''' its threshold.
        ''' </summary>
        Public Shared Function ComputeHoekBrownS(ByRef rockGoodness As Double, ByRef rockDisturbance As Double) As Double
            Return Math.Exp((rockGoodness - BinaryResources.GetDouble(88)) / (BinaryResources.GetDouble(690) - BinaryResources.GetDouble(43) * rockDisturbance))

        End Function

        ''' <summary>
        ''' The second exponential has a constant argument, so the exponent varies with rockGoodness
        ''' only through exp(−rockGoodness/GetDouble(96)).
        ''' </summary>
        Public Shared Function ComputeHoekBrownA(ByRef rockGoodness As Double) As Double
            Return BinaryResources.GetDouble(17) + BinaryResources.GetDouble(710) * (Math.Exp(-rockGoodness / BinaryResources.GetDouble(96)) - Math.Exp(BinaryResources.GetDouble(789)))

        End Function

        ''' <summary>
        ''' Finds s3 for normalStress with return_s3, then evaluates shear stress on the curve at
        ''' that s3. A NaN from either step reaches the caller unchanged, which
        ''' ReturnShearStrengthBase checks for.
        ''' </summary>
        Public Shared Function ReturnShearStrengthIteration(ByRef rockIntactUCS As Double, ByRef normalStress As Double,
                                     ByRef alpa As Double, ByRef msb As Double,
                                     ByRef gamma_r As Double,
                                     ByRef CLIMITS3 As Double) As Double

            Dim s3 As Double = return_s3(rockIntactUCS, normalStress,
                                       alpa, msb,
                                       gamma_r, CLIMITS3)
            Dim sfunct As Double = return_tFromS3(rockIntactUCS, alpa,
                                                  msb, gamma_r,
                                                  s3)
            Return sfunct
        End Function


        'iterative solver
        Public Shared Function return_s3(ByRef rockIntactUCS As Double, ByRef normalStress As Double,
                                     ByRef alpa As Double, ByRef msb As Double,
                                     ByRef gamma_r As Double,
                                     ByRef CLIMITS3 As Double) As Double


            ' The first guess is normalStress scaled by GetDouble(17).
            Dim as0 As Double = BinaryResources.GetDouble(17) * normalStress


            Dim sci2 As Double
            ' The loop bounds and step come from resource ints. If the loop makes no pass, sci2
            ' keeps the Double default of 0 and that value is returned.
            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(45) Step BinaryResources.GetInt(0)
                sci2 = return_s3bySciBase(rockIntactUCS, normalStress,
                                       alpa, msb, gamma_r, as0) * rockIntactUCS

                ' Tolerance is relative to the current guess. With zero normal stress, both the
                ' first guess and tol are zero, so only an exact match returns early.
                Dim tol As Double = Math.Abs(as0 * CLIMITS3)
                If (GeometryHelpers.VAL_IsWithinTolerance(sci2, as0, tol)) Then
                    Return sci2
                End If
                ' The next guess is the old guess plus the candidate, scaled by GetDouble(17). If
                ' the pass limit is reached, the last candidate sci2 is returned, not this updated
                ' guess.
                as0 = BinaryResources.GetDouble(17) * (as0 + sci2)
            Next
            Return sci2

        End Function

        ''' <summary>
        ''' Gives the candidate s3 divided by UCS, which return_s3 multiplies back. The formula is
        ''' normalStress/UCS − alpa·msb·B^alpa/(GetDouble(11) + alpa·msb·B^(alpa − GetDouble(9))),
        ''' where B = msb·s3X/UCS + gamma_r.
        ''' </summary>
        Public Shared Function return_s3bySciBase(ByRef rockIntactUCS As Double, ByRef normalStress As Double,
                                     ByRef alpa As Double, ByRef msb As Double, ByRef gamma_r As Double,
                                     ByRef s3X As Double) As Double
            Return normalStress / rockIntactUCS - (alpa * msb * (msb * s3X / rockIntactUCS + gamma_r) ^ alpa) / (BinaryResources.GetDouble(11) + alpa * msb * (msb * s3X / rockIntactUCS + gamma_r) ^ (alpa - BinaryResources.GetDouble(9)))

        End Function


        ''' <summary>
        ''' Uses the same B and the same term D = alpa·msb·B^(alpa − GetDouble(9)) as
        ''' return_s3bySciBase, returning UCS·B^alpa·sqrt(GetDouble(9) + D)/(GetDouble(11) + D). B
        ''' and D must stay identical in both methods.
        ''' </summary>
        Public Shared Function return_tFromS3(ByRef rockIntactUCS As Double, ByRef alpa As Double,
                                    ByRef msb As Double, ByRef gamma_r As Double,
                                    ByRef s3 As Double) As Double

            Return rockIntactUCS * (msb * s3 / rockIntactUCS + gamma_r) ^ alpa * Math.Sqrt(BinaryResources.GetDouble(9) + alpa * msb * (msb * s3 / rockIntactUCS + gamma_r) ^ (alpa - BinaryResources.GetDouble(9))) / (BinaryResources.GetDouble(11) + alpa * msb * (msb * s3 / rockIntactUCS + gamma_r) ^ (alpa - BinaryResources.GetDouble(9)))
        End Function

        ''' <summary>
        ''' Picks the exponent, m and s for the layer and passes them to the eight-argument overload
        ''' with IntactStrength, not RockQu, as intact strength. Model 0 and any unmatched code keep
        ''' the defaults: exponent GetDouble(17), m from DilationAngle and s from FactorJ.
        ''' </summary>
        Public Shared Sub SetMohrCoulombFromS3(ByRef InstantFriction As Double, ByRef InstantCohesion As Double,
            ByRef normalStress As Double, ByRef a As EarthPressure.SoilLayer2)
            Dim ahb As Double = BinaryResources.GetDouble(17)
            Dim mbf As Double = a.HoekBrownMi
            Dim gammaf As Double
            Dim mif As Double
            gammaf = a.FactorJ
            mif = a.DilationAngle
            Select Case a.RockStrengthModel - BinaryResources.GetInt(0)
                Case 1
                    If a.GeologicalStrengthIndex > BinaryResources.GetDouble(288) Then
                        gammaf = Math.Exp((a.GeologicalStrengthIndex - BinaryResources.GetDouble(88)) / BinaryResources.GetDouble(690))
                        mif = a.HoekBrownMi * Math.Exp((a.GeologicalStrengthIndex - BinaryResources.GetDouble(88)) / BinaryResources.GetDouble(367))
                    Else
                        gammaf = BinaryResources.GetDouble(8)
                        mif = mbf * Math.Exp((a.GeologicalStrengthIndex - BinaryResources.GetDouble(88)) / BinaryResources.GetDouble(367))
                        ahb = (BinaryResources.GetDouble(58) - a.GeologicalStrengthIndex / BinaryResources.GetDouble(137))
                    End If
                Case 2
                    mif = ComputeHoekBrownMb(a.GeologicalStrengthIndex, a.HoekBrownDisturbance, mbf)
                    gammaf = ComputeHoekBrownS(a.GeologicalStrengthIndex, a.HoekBrownDisturbance)
                    ahb = ComputeHoekBrownA(a.GeologicalStrengthIndex)

            End Select
            SetMohrCoulombFromS3(InstantFriction, InstantCohesion,
            ahb, mif, gammaf, a.IntactStrength, normalStress, a.HoekBrownMi)
        End Sub
        ''' <summary>
        ''' Solves s3 with tolerance factor GetDouble(134), as ReturnShearStrengthBase does. For s3
        ''' at or above GetDouble(8), the tangent is taken at ti = s3/UCS, floored. Otherwise the
        ''' tangent is taken at GetDouble(8), and cohesion and tan(friction) are both scaled by
        ''' r3^GetDouble(11), where r3 = max(msc + s3, GetDouble(8))/msc. A zero lithologyConstantMi
        ''' divides by zero in msc.
        ''' </summary>
        Public Shared Sub SetMohrCoulombFromS3(ByRef InstantFriction As Double, ByRef InstantCohesion As Double,
            ByRef alpa As Double, ByRef msb As Double,
                                    ByRef gamma_r As Double, ByRef rockIntactUCS As Double, ByRef normalStress As Double, ByRef lithologyConstantMi As Double)


            Dim CLIMITS3 As Double = BinaryResources.GetDouble(134)
            Dim s3 As Double = return_s3(rockIntactUCS, normalStress,
                                       alpa, msb,
                                       gamma_r, CLIMITS3)
            If s3 >= BinaryResources.GetDouble(8) Then
                Dim ti As Double = Math.Max(s3 / rockIntactUCS, BinaryResources.GetDouble(8))
                ' Arguments bind by position, so inside SetMohrCoulomb the parameter named slopeS
                ' holds msb and the one named msb holds gamma_r.
                SetMohrCoulomb(InstantFriction, InstantCohesion, alpa, msb, gamma_r, rockIntactUCS, ti)
                Exit Sub

            Else

                SetMohrCoulomb(InstantFriction, InstantCohesion, alpa,
                     msb, gamma_r, rockIntactUCS, BinaryResources.GetDouble(8))
                Dim msc As Double = rockIntactUCS / (BinaryResources.GetDouble(790) * lithologyConstantMi + BinaryResources.GetDouble(94)) * msb / lithologyConstantMi
                Dim r3 = Math.Max(msc + s3, BinaryResources.GetDouble(8)) / msc
                InstantCohesion *= r3 ^ BinaryResources.GetDouble(11)
                InstantFriction = Math.Atan(Math.Tan(InstantFriction) * r3 ^ BinaryResources.GetDouble(11))
                Exit Sub
            End If

        End Sub
        ''' <summary>
        ''' Uses the same two-branch tangent as SetMohrCoulombFromS3, but s3 comes from
        ''' ReturnS3_BishopSlopes and msc1 is built from disturbance with no mi factor. In that
        ''' call, slopeS fills the normalStress slot and gamma_r fills the msc slot. When
        ''' sciTransitionBarton equals GetDouble(8), s3 equals GetDouble(8) and passes the test, so
        ''' the scaling branch does not run.
        ''' </summary>
        Public Shared Sub SetMohrCoulombForSlopeBishop(ByRef phi1 As Double, ByRef c1 As Double, ByRef ac As Double, ByRef slopeS As Double, ByRef gamma_r As Double, ByRef rockIntactUCS As Double, ByRef sciTransitionBarton As Double, ByRef disturbance As Double)
            Dim msc1 As Double = rockIntactUCS / (BinaryResources.GetDouble(790) * disturbance + BinaryResources.GetDouble(94))
            Dim s3 As Double = ReturnS3_BishopSlopes(rockIntactUCS, slopeS, ac, gamma_r, msc1, sciTransitionBarton)
            If s3 >= BinaryResources.GetDouble(8) Then
                Dim ti As Double = Math.Max(s3 / rockIntactUCS, BinaryResources.GetDouble(8))
                SetMohrCoulomb(phi1, c1, ac, slopeS, gamma_r, rockIntactUCS, ti)
                Exit Sub
            Else

                SetMohrCoulomb(phi1, c1, ac, slopeS, gamma_r, rockIntactUCS, BinaryResources.GetDouble(8))
                Dim r3 As Double = Math.Max(msc1 + s3, BinaryResources.GetDouble(8)) / msc1
                c1 *= r3 ^ BinaryResources.GetDouble(11)
                phi1 = Math.Atan(Math.Tan(phi1) * r3 ^ BinaryResources.GetDouble(11))
                Exit Sub
            End If
        End Sub

        ''' <summary>
        ''' derSin feeds both the angle, asin(derSin/sa), and the cohesion's square-root term
        ''' through derSinOvH, so the two outputs describe one tangent at ti. If derSin/sa leaves
        ''' [−1, 1], Math.Asin returns NaN.
        ''' </summary>
        Public Shared Sub SetMohrCoulomb(ByRef phi1 As Double, ByRef c1 As Double, ByRef ac As Double, ByRef slopeS As Double, ByRef msb As Double, ByRef rockIntactUCS As Double, ByRef ti As Double)
            Dim derSin As Double = (BinaryResources.GetDouble(92) * ac * slopeS * (slopeS * ti + msb) ^ (ac - BinaryResources.GetDouble(9)))
            Dim sa As Double = BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + ac) * (BinaryResources.GetDouble(11) + ac) + derSin
            Dim derSinOvH As Double = derSin / ((BinaryResources.GetDouble(9) + ac) * (BinaryResources.GetDouble(11) + ac))
            phi1 = Math.Asin(derSin / sa)

            c1 = rockIntactUCS * ((BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * ac) * msb + (BinaryResources.GetDouble(9) - ac) * slopeS * ti) * (slopeS * ti + msb) ^ (ac - BinaryResources.GetDouble(9)) / ((BinaryResources.GetDouble(9) + ac) * (BinaryResources.GetDouble(11) + ac) * Math.Sqrt(BinaryResources.GetDouble(9) + derSinOvH))
        End Sub

        ''' <summary>
        ''' Returns GetDouble(17) for model 0, for model 1 above the threshold and for any unmatched
        ''' code. Model 1 at or below the threshold gets the linear rockGoodness form, and models 2
        ''' and 3 get ComputeHoekBrownA. This mirrors the alpa choices in ReturnShearStrengthBase,
        ''' which has no case 3.
        ''' </summary>
        Public Shared Function Return_ahb(ByRef RockStrengthModel As Integer, ByRef rockGoodness As Double) As Double
            Dim a_hb_rock As Double = BinaryResources.GetDouble(17)
            Select Case RockStrengthModel - BinaryResources.GetInt(0)
                Case 0
                    a_hb_rock = BinaryResources.GetDouble(17)

                Case 1
                    If rockGoodness > BinaryResources.GetDouble(288) Then
                        a_hb_rock = BinaryResources.GetDouble(17)
                    Else
                        a_hb_rock = BinaryResources.GetDouble(58) - rockGoodness / BinaryResources.GetDouble(137)
                    End If

                Case 2
                    a_hb_rock = ComputeHoekBrownA(rockGoodness)

                Case 3
                    a_hb_rock = ComputeHoekBrownA(rockGoodness)

            End Select

            Return a_hb_rock
        End Function

        Public Shared Function setTensileResistance(ByRef rockDisturbance As Double,
                                        ByRef rockIntactUCS As Double, ByRef tensileStrength As Double,
                                        ByRef gamma_r As Double,
                                        ByRef a_hb_rock As Double) As Double

            ' msc is built from UCS and disturbance as in SetMohrCoulombForSlopeBishop, and s1s3,
            ' s1Deriv and s3Deriv depend only on msc and UCS.
            Dim msc As Double = rockIntactUCS / (BinaryResources.GetDouble(790) * rockDisturbance + BinaryResources.GetDouble(94))
            Dim s1s3 As Double = Math.Sqrt(rockIntactUCS / msc + BinaryResources.GetDouble(9))
            Dim s1Deriv = BinaryResources.GetDouble(11) * (s1s3 - BinaryResources.GetDouble(9)) ^ BinaryResources.GetDouble(11)
            Dim s3Deriv = (BinaryResources.GetDouble(17) * s1s3 - BinaryResources.GetDouble(17)) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(9)
            Dim scic = tensileStrength + rockIntactUCS * (rockDisturbance * tensileStrength / rockIntactUCS + gamma_r) ^ (a_hb_rock)
            Dim sigmacmStar = s1s3 * (s1s3 - BinaryResources.GetDouble(11)) * tensileStrength
            ' A negative base under the fractional power makes scic NaN, so it is replaced with
            ' GetDouble(8) before the comparison below.
            If Double.IsNaN(scic) Then
                scic = BinaryResources.GetDouble(8)
            End If
            ' When sigmacmStar·T + scic is at or below GetDouble(8), the result is
            ' GetDouble(17)·(T − scic). Otherwise adjustedT adds a square-root term that has no
            ' NaN guard, so a negative radicand returns NaN.
            If sigmacmStar * tensileStrength + scic <= BinaryResources.GetDouble(8) Then
                Return BinaryResources.GetDouble(17) * (tensileStrength - scic)
            Else
                Dim adjustedT As Double = tensileStrength -
                    BinaryResources.GetDouble(17) * s1Deriv * msc +
                BinaryResources.GetDouble(17) * Math.Sqrt((s1Deriv * msc - BinaryResources.GetDouble(11) * tensileStrength) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(15) *
                       (tensileStrength ^ BinaryResources.GetDouble(11) + s1Deriv * msc * tensileStrength +
                       BinaryResources.GetDouble(11) * s1Deriv * s3Deriv * msc ^ BinaryResources.GetDouble(11)))
                Return BinaryResources.GetDouble(17) * (adjustedT - tensileStrength)
            End If
        End Function
        Public Shared Function ReturnS3_BishopSlopes(ByRef rockIntactUCS As Double, ByRef normalStress As Double, ByRef alpa As Double, ByRef msc As Double, ByRef msc_h1 As Double, ByRef sci As Double) As Double
            ' Returning early when sci equals GetDouble(8) keeps sci out of the division below.
            If sci = BinaryResources.GetDouble(8) Then Return BinaryResources.GetDouble(8)
            Dim sigmacm As Double = returnSigmacm(rockIntactUCS, normalStress, alpa, msc, msc_h1)
            ' s3 grows with sigmacm through both the linear factor and the power of sigmacm/sci.
            Return sigmacm * BinaryResources.GetDouble(791) * (sigmacm / sci) ^ BinaryResources.GetDouble(792)
        End Function
        Public Shared Function returnSigmacm(ByRef rockIntactUCS As Double, ByRef normalStress As Double, ByRef alpa As Double, ByRef msc As Double, ByRef msc_h1 As Double) As Double
            ' The denominator GetDouble(11)·(GetDouble(9) + alpa)·(GetDouble(11) + alpa) is the
            ' same product SetMohrCoulomb uses. The power term is NaN when
            ' normalStress/GetDouble(15) + msc is negative.
            Return rockIntactUCS * (normalStress + BinaryResources.GetDouble(15) * msc - (alpa * (normalStress - BinaryResources.GetDouble(93) * msc)) * (normalStress / BinaryResources.GetDouble(15) + msc) ^ (alpa - BinaryResources.GetDouble(9))) / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + alpa) * (BinaryResources.GetDouble(11) + alpa))
        End Function

    End Class
End Module
