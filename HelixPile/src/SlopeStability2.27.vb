' Computes slice-by-slice force balances for a slope analysis held in the Slices array. The main
' steps are: a ratio of summed slice terms for a chosen direction, base normal and shear forces
' with a vertical residual per slice for a trial lambda and factor of safety, optional Hoek-Brown
' adjustment of slice strength, and the placement of support loads onto slices. Slice fields act
' as shared state between the steps. MP_CalculateMXwater adds to each slice's Gradient, which
' MP_Lamda_EQ10 later reads. The MP_CalculateN_Tbase routines set the interslice forces from
' lambda before Sum_SFY reads them. The residuals and factors arrays are indexed by slice, so each
' needs at least GetUpperBound(0) + 1 entries.
Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis
        ''' <summary>
        ''' Returns the ratio of two sums taken from the index given by MP_StartNonZeroEi to one end
        ''' of the slice array. The numerator adds base-angle, surcharge, load-inclination and
        ''' Gradient terms. The denominator adds DeltaX times the interslice shape terms. A
        ''' direction of zero or less walks up to the last slice, and a positive direction walks
        ''' down to index 0. A zero denominator gives Infinity or NaN, because the division is in
        ''' Double and raises no exception.
        ''' </summary>
        Public Function MP_Lamda_EQ10(ByRef analysis As SlopeAnalysis, ByVal direction As Integer) As Double
            Dim i As Integer
            Dim lastIndex As Integer = analysis.Slices.GetUpperBound(0)
            Dim startIndex As Integer
            Dim momentTerm, baseForce, numerator, denominator As Double
            ' Both sums start from the constant GetDouble(8), so that value enters each sum once,
            ' before any slice term.
            numerator = BinaryResources.GetDouble(8) : denominator = BinaryResources.GetDouble(8)
            ' Slices on the far side of startIndex from the walk's end contribute nothing to
            ' either sum.
            startIndex = MP_StartNonZeroEi(analysis, direction)
            If direction <= 0 Then
                For i = startIndex To lastIndex
                    ' The first numerator term scales the slice width and the two shape terms by
                    ' the tangent of the base angle Gap.
                    momentTerm = analysis.Slices(i).DeltaX * (analysis.Slices(i).BottomShift + analysis.Slices(i).ExtraLoadX) * Math.Tan(analysis.Slices(i).Gap) 'EARTH GENERALIZED TO CALCULATE THETA WITHOUT FR
                    momentTerm += ((analysis.Slices(i).Curvature) * (analysis.Slices(i).LoadFactor) * BinaryResources.GetDouble(11) * (analysis.Slices(i).Moment - BinaryResources.GetDouble(17) * (analysis.Slices(i).BottomLeftY + analysis.Slices(i).BottomLevel))) 'SURCHARGE EFFECT FOR NON-RECTANGULAR CASE
                    ' ExternalLoad, AuxiliaryLoad and Gradient are read from Me.Slices, while the
                    ' other terms come from analysis.Slices. These are the same array only when
                    ' analysis is this instance.
                    momentTerm += BinaryResources.GetDouble(11) * (Me.Slices(i).ExternalLoad + Me.Slices(i).AuxiliaryLoad) * Math.Sin(analysis.Slices(i).Head) * (analysis.Slices(i).Rise) 'PORE-PRESSURE FORCE EQ
                    ' Gradient holds whatever MP_CalculateMXwater has accumulated, so that routine
                    ' must run first for its moments to count here. Running it twice doubles their
                    ' share.
                    momentTerm += (BinaryResources.GetDouble(11) * Me.Slices(i).Gradient)
                    numerator += momentTerm
                    ' Example: DeltaX 2, CoefficientLeft 1, ExtraLoadX 3, Bulge 0.5 and
                    ' BottomShift 4 give 2 * (3 + 2) = 10 added to the denominator.
                    baseForce = analysis.Slices(i).DeltaX * ((analysis.Slices(i).CoefficientLeft * analysis.Slices(i).ExtraLoadX) + ((analysis.Slices(i).Bulge * analysis.Slices(i).BottomShift))) 'FORCE ALONG THE BASE OF SLICE
                    denominator += baseForce
                Next
            Else
                'COMPLETELY BF DEPENDENT FOR OUTSIDE CALCULATIONS
                For i = startIndex To 0 Step -1
                    ' The downward walk uses the same terms as the upward walk, from startIndex
                    ' down to the first slice.
                    momentTerm = analysis.Slices(i).DeltaX * (analysis.Slices(i).BottomShift + analysis.Slices(i).ExtraLoadX) * Math.Tan(analysis.Slices(i).Gap) 'EARTH GENERALIZED TO CALCULATE THETA WITHOUT FR
                    ' Unlike the upward walk, Curvature enters here by its absolute value, so a
                    ' negative curvature does not flip the sign of the surcharge term.
                    momentTerm += (Math.Abs(analysis.Slices(i).Curvature) * (analysis.Slices(i).LoadFactor) * BinaryResources.GetDouble(11) * (analysis.Slices(i).Moment - BinaryResources.GetDouble(17) * (analysis.Slices(i).BottomLeftY + analysis.Slices(i).BottomLevel))) 'SURCHARGE EFFECT FOR NON-RECTANGULAR CASE
                    momentTerm += BinaryResources.GetDouble(11) * (Me.Slices(i).ExternalLoad + Me.Slices(i).AuxiliaryLoad) * Math.Sin(analysis.Slices(i).Head) * (analysis.Slices(i).Rise) 'PORE-PRESSURE FORCE EQ
                    momentTerm += (BinaryResources.GetDouble(11) * Me.Slices(i).Gradient)
                    numerator += momentTerm
                    baseForce = analysis.Slices(i).DeltaX * ((analysis.Slices(i).CoefficientLeft * analysis.Slices(i).ExtraLoadX) + ((analysis.Slices(i).Bulge * analysis.Slices(i).BottomShift))) 'FORCE ALONG THE BASE OF SLICE
                    denominator += baseForce
                Next
            End If



            ' This assignment is the function's return value.
            MP_Lamda_EQ10 = numerator / denominator
        End Function
        ''' <summary>
        ''' For a trial lambda and factor of safety, this sets each slice's interslice forces, base
        ''' normal force (Area) and mobilised shear (EffectiveForce). It then stores the gap between
        ''' the slice's vertical load sum and the vertical part of its base reaction in residuals.
        ''' The factors array receives the trial factorOfSafety at every index. averageFactor leaves
        ''' with the entry factorOfSafety unless converged is True after the loop.
        ''' </summary>
        Public Sub MP_CalculateN_Tbase(ByRef analysis As SlopeAnalysis, ByRef direction As Integer, ByRef lambda As Double, ByRef factorOfSafety As Double, ByVal tolerance As Double, ByRef residuals() As Double, ByRef factors() As Double, ByRef converged As Boolean, ByRef averageFactor As Double)
            Dim i As Integer
            Dim upper As Integer = analysis.Slices.GetUpperBound(0)
            Dim sumForcesY As Double
            Dim baseForcesY As Double
            Dim residual As Double
            Dim firstIndex As Integer
            Dim lastIndex As Integer = upper
            Dim factorSum As Double = 0

            converged = False
            averageFactor = factorOfSafety
            For i = 0 To upper
                ' Both interslice forces are set first, because Sum_SFY below reads them. Example:
                ' lambda 0.2, CoefficientLeft 1 and ExtraLoadX 50 give InterSliceForceLeft 10.
                analysis.Slices(i).InterSliceForceLeft = lambda * analysis.Slices(i).CoefficientLeft * analysis.Slices(i).ExtraLoadX '  force along the left-slice boundary
                analysis.Slices(i).LeftLoad = lambda * analysis.Slices(i).Bulge * analysis.Slices(i).BottomShift  'force along  right slice boundary
                ' Area holds the base normal force that MP_CalculateN returns for this lambda and
                ' factor of safety. The following lines treat it as the normal force.
                analysis.Slices(i).Area = analysis.Slices(i).MP_CalculateN(analysis.Slices(i), lambda, factorOfSafety) 'sigma'A * tx / kPa
                ' The shear is the Mohr-Coulomb strength divided by the trial factor. Example:
                ' Area 100, tan of FrictionAngle 0.5, Cohesion2 * Length 20 and factorOfSafety 1.4
                ' give 70 / 1.4 = 50. A factor of zero gives Infinity.
                analysis.Slices(i).EffectiveForce = (analysis.Slices(i).Area * Math.Tan(analysis.Slices(i).FrictionAngle) + analysis.Slices(i).Cohesion2 * analysis.Slices(i).Length) / (factorOfSafety)  'tau'a
                ' Sum_SFY uses the slice's BaseShearForce, not the EffectiveForce just computed.
                ' Its interslice sign comes from DR_Side.
                sumForcesY = Sum_SFY(analysis.Slices(i), direction) ' sum of forces in y
                baseForcesY = SUM_BaseFY(analysis.Slices(i).Area, analysis.Slices(i).EffectiveForce, analysis.Slices(i).Gap) 'sum of vertical reaction forces along the base of the slice
                ' Example: sumForcesY 500 and baseForcesY 496 leave a residual of 4.
                residual = sumForcesY - baseForcesY
                residuals(i) = residual
                factors(i) = factorOfSafety
                ' The limit is relative to sumForcesY: tolerance 0.01 and sumForcesY 500 allow a
                ' residual of 5. When sumForcesY is zero or negative, the limit is not positive,
                ' so any nonzero residual fails.
                If Math.Abs(residual) > tolerance * sumForcesY Then
                    'Has Not Met Convergence Criteria
                    'determine if more than one convergence is still needed
                    If direction <= 0 Then
                        ' Only when direction is zero or less, an unconverged slice whose
                        ' BottomShift equals GetDouble(8) moves firstIndex past itself. Later
                        ' matches overwrite earlier ones, so firstIndex ends just after the last
                        ' such slice. The last slice is excluded so that the averaging range
                        ' cannot be empty. firstIndex is 0 if nothing matches.
                        If analysis.Slices(i).BottomShift = BinaryResources.GetDouble(8) And i < upper Then
                            firstIndex = i + 1
                        End If
                    End If
                End If
            Next
            ' When converged is set, averageFactor becomes the mean of factors over firstIndex to
            ' lastIndex. Example: entries 1.2, 1.3 and 1.4 at indexes 2 to 4 give 1.3.
            If converged Then
                For i = firstIndex To lastIndex
                    factorSum += factors(i)
                Next
                averageFactor = factorSum / (lastIndex - firstIndex + 1)
            End If
        End Sub
        ''' <summary>
        ''' Follows the same flow as MP_CalculateN_Tbase, but compares each slice's Mohr-Coulomb
        ''' strength with a Hoek-Brown strength. Where the two differ beyond toleranceRatio, the
        ''' slice's cohesion and friction fields are moved toward the Hoek-Brown values and the
        ''' result is flagged False. The flag returns to True at the end if the summed strengths
        ''' over all slices agree within the fraction GetDouble(241). The True result therefore
        ''' means that no slice needed adjustment or that the totals agree.
        ''' </summary>
        Public Function MP_CalculateN_Tbase_HoekBrown(ByRef analysis As SlopeAnalysis, ByRef direction As Integer, ByRef lambda As Double, ByRef factorOfSafety As Double, ByVal tolerance As Double, ByRef residuals() As Double, ByRef factors() As Double, ByRef converged As Boolean, ByRef averageFactor As Double) As Boolean
            MP_CalculateN_Tbase_HoekBrown = True
            Dim i As Integer
            Dim upper As Integer = analysis.Slices.GetUpperBound(0)
            converged = False
            averageFactor = factorOfSafety
            Dim sumForcesY As Double
            Dim baseForcesY As Double
            Dim residual As Double
            Dim firstIndex, lastIndex As Integer
            lastIndex = upper
            firstIndex = 0
            Dim strength As Double
            ' toleranceRatio sets the per-slice tolerance as a fraction of that slice's
            ' Mohr-Coulomb strength.
            Dim toleranceRatio As Double = BinaryResources.GetDouble(69)
            Dim hbCohesion1, hbCohesion2, hbFriction1, hbFriction2, hbStrength, mohrCoulombSum, hoekBrownSum As Double
            mohrCoulombSum = 0 : hoekBrownSum = 0
            For i = 0 To upper
                analysis.Slices(i).InterSliceForceLeft = lambda * analysis.Slices(i).CoefficientLeft * analysis.Slices(i).ExtraLoadX '  force along the left-slice boundary
                analysis.Slices(i).LeftLoad = lambda * analysis.Slices(i).Bulge * analysis.Slices(i).BottomShift  'force along  right slice boundary
                analysis.Slices(i).Area = analysis.Slices(i).MP_CalculateN(analysis.Slices(i), lambda, factorOfSafety) 'sigma'A * tx / kPa
                ' Math.Max floors the normal force at the constant GetDouble(8) before friction is
                ' applied. A lower Area therefore contributes only the floor's friction, while the
                ' cohesion part is unaffected.
                strength = (Math.Max(analysis.Slices(i).Area, BinaryResources.GetDouble(8)) * Math.Tan(analysis.Slices(i).FrictionAngle)) + (analysis.Slices(i).Cohesion2 * analysis.Slices(i).Length)
                ' mohrCoulombSum collects the strength before any Hoek-Brown replacement, so the
                ' final comparison sets raw Mohr-Coulomb totals against Hoek-Brown totals.
                mohrCoulombSum += strength

                ' GetHoekBrownStrengthBase receives the Mohr-Coulomb strength and the normal
                ' force. The four hb values passed with them drive the field updates below.
                hbStrength = analysis.Slices(i).GetHoekBrownStrengthBase(strength, analysis.Slices(i).Area, hbCohesion1, hbCohesion2, hbFriction1, hbFriction2)
                hoekBrownSum += hbStrength
                ' An exact match skips the tolerance check. Otherwise only a difference outside
                ' the tolerance replaces the strength and changes the slice fields.
                If strength <> hbStrength Then
                    'REITERATE ANALYSIS - UPDATE COHESION AND FRICTION VALUES FOR THE NEXT ITERATION
                    If (GeometryHelpers.VAL_IsWithinTolerance(strength, hbStrength, Math.Abs(toleranceRatio * strength)) = True) Then
                    Else
                        'A VERY SIGNIFICANT DIFFERENCE BETWEEN HOEK-BROWN ENVELOPE AND MOHR-COULOMB STRENGTH
                        strength = hbStrength
                        ' Each cohesion field becomes GetDouble(17) times the sum of its old value
                        ' and the Hoek-Brown value. These writes go to Me.Slices and shape later
                        ' iterations, while this pass already uses hbStrength through strength.
                        Me.Slices(i).LeftC = BinaryResources.GetDouble(17) * (Me.Slices(i).LeftC + hbCohesion1)
                        Me.Slices(i).Acceleration = BinaryResources.GetDouble(17) * (Me.Slices(i).Acceleration + hbCohesion2)
                        ' Cohesion2 must be rebuilt after both parts are updated, so that it
                        ' reflects the new LeftC and Acceleration.
                        Me.Slices(i).Cohesion2 = BinaryResources.GetDouble(17) * (Me.Slices(i).LeftC + Me.Slices(i).Acceleration)

                        ' The friction angles are combined through their tangents and converted
                        ' back with Atan, so the blend is linear in tan, not in the angle.
                        Me.Slices(i).Depth = Math.Atan(BinaryResources.GetDouble(17) * (Math.Tan(Me.Slices(i).Depth) + Math.Tan(hbFriction1)))
                        Me.Slices(i).RightBaseAngle = Math.Atan(BinaryResources.GetDouble(17) * (Math.Tan(Me.Slices(i).RightBaseAngle) + Math.Tan(hbFriction2)))
                        ' FrictionAngle is rebuilt only after Depth and RightBaseAngle are
                        ' updated, for the same reason as Cohesion2.
                        Me.Slices(i).FrictionAngle = Math.Atan(BinaryResources.GetDouble(17) * (Math.Tan(Me.Slices(i).Depth) + Math.Tan(Me.Slices(i).RightBaseAngle)))
                        ' The loop carries on after the flag drops, so every slice still gets its
                        ' residual and its factor.
                        MP_CalculateN_Tbase_HoekBrown = False
                    End If
                End If

                ' The mobilised shear uses the possibly replaced strength, so a large mismatch
                ' puts the Hoek-Brown value into this pass's equilibrium.
                analysis.Slices(i).EffectiveForce = strength / (factorOfSafety)  'tau'A  CRITERIA TO ITERATED FROM HERE BETA A
                sumForcesY = Sum_SFY(analysis.Slices(i), direction) ' sum of forces in y
                baseForcesY = SUM_BaseFY(analysis.Slices(i).Area, analysis.Slices(i).EffectiveForce, analysis.Slices(i).Gap) 'sum of vertical reaction forces along the base of the slice
                residual = sumForcesY - baseForcesY
                residuals(i) = residual
                factors(i) = factorOfSafety
                ' This uses the same relative residual test and firstIndex rule as
                ' MP_CalculateN_Tbase.
                If Math.Abs(residual) > tolerance * sumForcesY Then
                    'Has Not Met Convergence Criteria
                    'determine if more than one convergence is still needed
                    If direction <= 0 Then
                        If analysis.Slices(i).BottomShift = BinaryResources.GetDouble(8) And i < upper Then
                            firstIndex = i + 1
                        End If
                    End If
                End If
            Next
            ' The averaging matches MP_CalculateN_Tbase and applies only when converged is True.
            If converged Then
                Dim factorSum As Double = 0
                For i = firstIndex To lastIndex
                    factorSum += factors(i)
                Next
                averageFactor = factorSum / (lastIndex - firstIndex + 1)
            End If
            ' A per-slice mismatch is accepted if the summed Hoek-Brown strength lies within
            ' GetDouble(241) times the absolute Mohr-Coulomb total.
            If MP_CalculateN_Tbase_HoekBrown = False Then
                If (GeometryHelpers.VAL_IsWithinTolerance(mohrCoulombSum, hoekBrownSum, Math.Abs(BinaryResources.GetDouble(241) * mohrCoulombSum)) = True) Then
                    MP_CalculateN_Tbase_HoekBrown = True
                End If
            End If
        End Function
        ''' <summary>
        ''' Identical in flow to MP_CalculateN_Tbase_HoekBrown, except that only the cohesion fields
        ''' (LeftC, Acceleration, Cohesion2) are adjusted. Depth, RightBaseAngle and FrictionAngle
        ''' keep their values.
        ''' </summary>
        Public Function MP_CalculateN_Tbase_HoekBrownSHEARONLY(ByRef analysis As SlopeAnalysis, ByRef direction As Integer, ByRef lambda As Double, ByRef factorOfSafety As Double, ByVal tolerance As Double, ByRef residuals() As Double, ByRef factors() As Double, ByRef converged As Boolean, ByRef averageFactor As Double) As Boolean
            'STRENGTH IS COMPARED TO CRITICAL INTERSLICE SHEAR ENVELOPE
            MP_CalculateN_Tbase_HoekBrownSHEARONLY = True
            Dim i As Integer
            Dim upper As Integer = analysis.Slices.GetUpperBound(0)
            converged = False
            averageFactor = factorOfSafety
            Dim sumForcesY As Double
            Dim baseForcesY As Double
            Dim residual As Double
            Dim firstIndex, lastIndex As Integer
            lastIndex = upper
            firstIndex = 0
            Dim strength As Double
            Dim toleranceRatio As Double = BinaryResources.GetDouble(69)
            Dim hbCohesion1, hbCohesion2, hbStrength, mohrCoulombSum, hoekBrownSum As Double
            mohrCoulombSum = 0 : hoekBrownSum = 0
            For i = 0 To upper
                analysis.Slices(i).InterSliceForceLeft = lambda * analysis.Slices(i).CoefficientLeft * analysis.Slices(i).ExtraLoadX '  force along the left-slice boundary
                analysis.Slices(i).LeftLoad = lambda * analysis.Slices(i).Bulge * analysis.Slices(i).BottomShift  'force along  right slice boundary
                analysis.Slices(i).Area = analysis.Slices(i).MP_CalculateN(analysis.Slices(i), lambda, factorOfSafety) 'sigma'A * tx / kPa
                ' The same floor on the normal force applies as in the Hoek-Brown routine.
                strength = (Math.Max(analysis.Slices(i).Area, BinaryResources.GetDouble(8)) * Math.Tan(analysis.Slices(i).FrictionAngle)) + (analysis.Slices(i).Cohesion2 * analysis.Slices(i).Length)
                mohrCoulombSum += strength
                ' The shear-only variant passes two cohesion values and no friction values.
                hbStrength = analysis.Slices(i).GetHoekBrownStrengthBase_SHEARONLY(strength, analysis.Slices(i).Area, hbCohesion1, hbCohesion2)
                hoekBrownSum += hbStrength
                If strength <> hbStrength Then
                    'REITERATE ANALYSIS - UPDATE COHESION VALUES FOR THE NEXT ITERATION
                    If (GeometryHelpers.VAL_IsWithinTolerance(strength, hbStrength, Math.Abs(toleranceRatio * strength)) = True) Then
                    Else
                        'A VERY SIGNIFICANT DIFFERENCE BETWEEN HOEK-BROWN ENVELOPE AND MOHR-COULOMB STRENGTH
                        strength = hbStrength
                        Me.Slices(i).LeftC = BinaryResources.GetDouble(17) * (Me.Slices(i).LeftC + hbCohesion1)
                        Me.Slices(i).Acceleration = BinaryResources.GetDouble(17) * (Me.Slices(i).Acceleration + hbCohesion2)
                        ' Cohesion2 is rebuilt after both cohesion parts change.
                        Me.Slices(i).Cohesion2 = BinaryResources.GetDouble(17) * (Me.Slices(i).LeftC + Me.Slices(i).Acceleration)
                        ' The flag can return to True in the summed-strength check at the end.
                        MP_CalculateN_Tbase_HoekBrownSHEARONLY = False
                    End If
                End If
                ' As in the full Hoek-Brown routine, the shear is taken from the strength that may
                ' have been replaced.
                analysis.Slices(i).EffectiveForce = strength / (factorOfSafety)  'tau'A  CRITERIA TO ITERATED FROM HERE BETA A
                sumForcesY = Sum_SFY(analysis.Slices(i), direction) ' sum of forces in y
                baseForcesY = SUM_BaseFY(analysis.Slices(i).Area, analysis.Slices(i).EffectiveForce, analysis.Slices(i).Gap) 'sum of vertical reaction forces along the base of the slice
                residual = sumForcesY - baseForcesY
                residuals(i) = residual
                factors(i) = factorOfSafety
                ' This applies the same relative residual test as the other two routines.
                If Math.Abs(residual) > tolerance * sumForcesY Then
                    'Has Not Met Convergence Criteria
                    'determine if more than one convergence is still needed
                    If direction <= 0 Then
                        If analysis.Slices(i).BottomShift = BinaryResources.GetDouble(8) And i < upper Then
                            firstIndex = i + 1
                        End If
                    End If
                End If
            Next
            If converged Then
                Dim factorSum As Double = 0
                For i = firstIndex To lastIndex
                    factorSum += factors(i)
                Next
                averageFactor = factorSum / (lastIndex - firstIndex + 1)
            End If
            ' A flagged mismatch is accepted when the totals agree within GetDouble(241) of the
            ' Mohr-Coulomb sum.
            If MP_CalculateN_Tbase_HoekBrownSHEARONLY = False Then
                If (GeometryHelpers.VAL_IsWithinTolerance(mohrCoulombSum, hoekBrownSum, Math.Abs(BinaryResources.GetDouble(241) * mohrCoulombSum)) = True) Then
                    MP_CalculateN_Tbase_HoekBrownSHEARONLY = True
                End If
            End If
        End Function
        ''' <summary>
        ''' Returns the vertical part of the base reaction, normal times sin plus shear times cos of
        ''' the base angle. Example: normal 100, shear 40 and angle 0 give 40. The ByRef arguments
        ''' are not changed.
        ''' </summary>
        Public Function SUM_BaseFY(ByRef normalForce As Double, ByRef shearForce As Double, ByRef baseAngle As Double) As Double
            SUM_BaseFY = normalForce * (Math.Sin(baseAngle)) + shearForce * Math.Cos(baseAngle)
        End Function
        ''' <summary>
        ''' Sums the vertical loads on one slice. The direction argument is not read.
        ''' </summary>
        Public Function Sum_SFY(ByRef currentSlice As Slice, ByRef direction As Integer) As Double
            ' Interslice terms enter with DR_Side as the sign. Example: DR_Side 1,
            ' InterSliceForceLeft 10 and LeftLoad 4 give a net interslice term of -6. The base
            ' shear is removed through the cosine of Gap.
            Sum_SFY = (currentSlice.ExternalLoad + currentSlice.AuxiliaryLoad) * Math.Cos(currentSlice.ForceInclination) + (currentSlice.LoadFactor * (BinaryResources.GetDouble(9) - currentSlice.Anchor)) + (currentSlice.BottomWaterForce + currentSlice.ExternalForceB) - (currentSlice.DR_Side * currentSlice.InterSliceForceLeft) + (currentSlice.DR_Side * currentSlice.LeftLoad) - (currentSlice.BaseShearForce * Math.Cos(currentSlice.Gap))
            Return Sum_SFY
        End Function
        ''' <summary>
        ''' Solves one slice's base normal force from a vertical load and a base shear, and writes
        ''' it to Area. It writes the mobilised shear to EffectiveForce. It returns the available
        ''' Mohr-Coulomb strength divided by the absolute value of that shear.
        ''' </summary>
        Public Function Slice_GenNormalAndBase(ByRef currentSlice As Slice, ByRef verticalLoad As Double, ByRef baseShear As Double) As Double
            ' Since cos + tan * sin equals 1 / cos, this is verticalLoad * cos - baseShear * sin.
            ' Example: Gap 0 and verticalLoad 100 give Area 100.
            currentSlice.Area = (verticalLoad - Math.Tan(currentSlice.Gap) * baseShear) / (Math.Cos(currentSlice.Gap) + Math.Tan(currentSlice.Gap) * Math.Sin(currentSlice.Gap))
            currentSlice.EffectiveForce = currentSlice.Area * Math.Tan(currentSlice.Gap) + baseShear / Math.Cos(currentSlice.Gap)
            ' Example: Gap 0, baseShear 20, tan of FrictionAngle 0.5 and Cohesion2 * Length 10
            ' give (50 + 10) / 20 = 3. A zero EffectiveForce gives Infinity or NaN.
            Slice_GenNormalAndBase = (currentSlice.Area * Math.Tan(currentSlice.FrictionAngle) + currentSlice.Cohesion2 * currentSlice.Length) / Math.Abs(currentSlice.EffectiveForce)
            Return Slice_GenNormalAndBase
        End Function
        ''' <summary>
        ''' Returns the largest value that MP_FSmin gives across all slices. Because fsMin starts at
        ''' the Double default of 0, the result is never below 0. An empty array (upper bound -1)
        ''' returns 0.
        ''' </summary>
        Public Function MP_FsMIN(ByRef analysis As SlopeAnalysis, ByRef factorOfSafety As Double) As Double
            Dim fsMin As Double
            Dim i As Integer

            Dim upper As Integer = analysis.Slices.GetUpperBound(0)
            For i = 0 To upper
                fsMin = Math.Max(fsMin, analysis.Slices(i).MP_FSmin(factorOfSafety))
            Next
            MP_FsMIN = fsMin
        End Function
        ''' <summary>
        ''' Adds each slice's MP_CalculateMXslice result onto its Gradient. MP_Lamda_EQ10 later
        ''' reads Gradient.
        ''' </summary>
        Public Sub MP_CalculateMXwater(ByRef analysis As SlopeAnalysis)
            Dim i As Integer
            Dim upper As Integer = analysis.Slices.GetUpperBound(0)
            Dim waterMoment As Double
            For i = 0 To upper
                waterMoment = analysis.Slices(i).MP_CalculateMXslice(analysis.Slices(i))
                ' The addition accumulates, so Gradient must hold its base value before this call,
                ' and repeated calls add the moment again.
                analysis.Slices(i).Gradient += waterMoment
            Next
        End Sub
        ''' <summary>
        ''' Applies support loads as per-unit-width forces on slices for the given stage. Nothing is
        ''' placed when there are no supports or when SUP_Type equals GetInt(2). An exception ends
        ''' placement and is passed on to the caller.
        ''' </summary>
        Public Sub MP_PlaceSupportFxFyMXY(ByRef analysis As SlopeAnalysis, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef boringData As BoringHelpers.Boring, ByRef searchSettings As SlopeSearchSettings, ByRef firstOption As Boolean, ByRef secondOption As Boolean, ByRef project As CountryLookup.ProjectModel)
            ' These locals are declared once for all supports, so any value not reassigned for a
            ' support keeps the previous support's value. For example, if SUP_Type is outside 0 to
            ' 2, force is left unchanged.
            Dim supportIndex, wallSlice, endSlice, tiebackSlice As Integer
            Dim reverseFlag As Integer
            Dim tiebackRatio, auxValue1, auxValue2, pointX, pointZ, angle, forceAngle, force, capacity As Double
            Dim tension, connectionStrength, connectionStrengthUlt As Double
            Dim reinforcementIndex As Integer
            If section.Supports2.Count <> 0 Then
                ' tiebackRatio starts at GetDouble(9) and changes only where EFF_Tieback reassigns
                ' it.
                tiebackRatio = BinaryResources.GetDouble(9)
                If searchSettings.SUP_Type <> BinaryResources.GetInt(2) Then
                    Try
                        For supportIndex = 0 To section.Supports2.Count - 1
                            If section.Supports2(supportIndex).IsActive(stage) Then
                                ' The slice indexes are reset for each support so that the
                                ' negative checks below never see a slice found for an earlier
                                ' support.
                                endSlice = -1
                                wallSlice = -1
                                tiebackSlice = -1
                                ' The slice is located at the support's wall index from its base
                                ' offset and elevation. If no slice is found, the whole support is
                                ' skipped, including any anchor-end load.
                                wallSlice = CInt(ReturnSliceAtWallIndex(analysis.Slices, section.Supports2(supportIndex).WallIndex, True, section, section.Supports2(supportIndex).BaseOffset, section.Supports2(supportIndex).Elevation))
                                If wallSlice >= 0 Then
                                    ' Each branch picks which slices receive the load:
                                    ' tieback-style supports load an anchor point, types 1 to 3
                                    ' load the wall and an equal, opposite anchor point, types 4
                                    ' and 5 load the wall only, and types 8 to 10 load the
                                    ' reinforcement point.
                                    Select Case section.Supports2(supportIndex).Type
                                        Case 0
                                            'TIEBACK
                                            If section.UseRightWall And section.Supports2(supportIndex).WallIndexEnd >= 0 Then
                                                endSlice = CInt(ReturnSliceAtWallIndex(analysis.Slices, section.Supports2(supportIndex).WallIndexEnd, False, section, section.Supports2(supportIndex).BaseOffset, section.Supports2(supportIndex).Elevation))
                                            End If
                                            ' The stored Angle is scaled by GetDouble(10) /
                                            ' GetDouble(90) before being used with Cos and Sin.
                                            ' forceAngle adds GetDouble(10) to it.
                                            angle = section.Supports2(supportIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                            forceAngle = angle + BinaryResources.GetDouble(10)
                                            ' SUP_Type selects the force source: 0 uses
                                            ' AxialForces, 1 uses Pall, and 2 uses Pult for this
                                            ' stage.
                                            Select Case searchSettings.SUP_Type
                                                Case 0
                                                    force = section.Supports2(supportIndex).AxialForces(stage)
                                                Case 1
                                                    force = section.Supports2(supportIndex).Pall(stage)
                                                Case 2
                                                    force = section.Supports2(supportIndex).Pult(stage)
                                            End Select
                                            ' The force is negated and spread over Spacing.
                                            ' Example: 200 at a spacing of 2 gives -100. A zero
                                            ' Spacing gives Infinity.
                                            force = -force / section.Supports2(supportIndex).Spacing
                                            If endSlice < 0 Then
                                                ' With no end slice, EFF_Tieback returns the
                                                ' capacity ratio, the anchor point, its slice and
                                                ' reverseFlag. This branch puts no load on
                                                ' wallSlice.
                                                tiebackRatio = EFF_Tieback(stage, section.Supports2(supportIndex), analysis, boringData, project.Slots, auxValue1, auxValue2, DR_Side, section.ProjectInfo.UnitSystem, soilLayers, codeSet, section, pointX, pointZ, tiebackSlice, reverseFlag, firstOption, secondOption, project)
                                                ' The ratio is rounded to GetInt(2) decimals before
                                                ' it is compared with GetDouble(9).
                                                If tiebackSlice >= 0 And Math.Round(tiebackRatio, BinaryResources.GetInt(2)) > BinaryResources.GetDouble(9) Then
                                                    Select Case searchSettings.SUP_Type
                                                        Case 0
                                                            capacity = section.Supports2(supportIndex).AxialForces(stage)
                                                        Case 1
                                                            capacity = section.Supports2(supportIndex).Pall(stage)
                                                        Case 2
                                                            capacity = section.Supports2(supportIndex).Pult(stage)
                                                    End Select
                                                    ' Example: a capacity of 200, ratio 0.5 and spacing
                                                    ' 2 give -50.
                                                    capacity = -capacity * tiebackRatio / section.Supports2(supportIndex).Spacing
                                                    ' The anchor load uses the reverseFlag that
                                                    ' EFF_Tieback returns, not a fixed True.
                                                    analysis.Slices(tiebackSlice).Force_GenerateMomentsForcesToSlices(capacity, pointX, pointZ, forceAngle, DR_Side, reverseFlag)
                                                Else
                                                    'DO NOTHING - OUTSIDE OF THE WALL BOUNDS..NO TIEBACK CALCULATED
                                                End If
                                            Else
                                                ' The anchor point lies Lfree back along the support
                                                ' angle from its head. Example: Angle 0, BaseOffset
                                                ' 10, Elevation 3 and Lfree 5 give the point (5, 3).
                                                pointX = section.Supports2(supportIndex).BaseOffset - Math.Cos(angle) * section.Supports2(supportIndex).Lfree
                                                pointZ = section.Supports2(supportIndex).Elevation - Math.Sin(angle) * section.Supports2(supportIndex).Lfree
                                                ' When the support reaches the opposite wall, the
                                                ' negated force goes onto that wall's slice at the
                                                ' free-length point.
                                                analysis.Slices(endSlice).Force_GenerateMomentsForcesToSlices(force, pointX, pointZ, forceAngle, DR_Side, True)
                                            End If
                                        ' Types 1 and 3 push the wall slice with the positive
                                        ' force and put the equal, opposite force at the
                                        ' free-length end.
                                        Case 1, 3
                                            angle = section.Supports2(supportIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                            forceAngle = angle + BinaryResources.GetDouble(10)
                                            Select Case searchSettings.SUP_Type
                                                Case 0
                                                    force = section.Supports2(supportIndex).AxialForces(stage)
                                                Case 1
                                                    force = section.Supports2(supportIndex).Pall(stage)
                                                Case 2
                                                    force = section.Supports2(supportIndex).Pult(stage)
                                            End Select
                                            force = force / section.Supports2(supportIndex).Spacing
                                            ' The wall load uses angle, while the anchor loads
                                            ' below use forceAngle.
                                            analysis.Slices(wallSlice).Force_GenerateMomentsForcesToSlices(force, section.Supports2(supportIndex).BaseOffset, section.Supports2(supportIndex).Elevation, angle, DR_Side, True)
                                            ' As for tiebacks, an end slice on the opposite wall
                                            ' is used only with the right wall and a valid
                                            ' WallIndexEnd.
                                            If section.UseRightWall And section.Supports2(supportIndex).WallIndexEnd >= 0 Then
                                                endSlice = CInt(ReturnSliceAtWallIndex(analysis.Slices, section.Supports2(supportIndex).WallIndexEnd, False, section, section.Supports2(supportIndex).BaseOffset, section.Supports2(supportIndex).Elevation))
                                            End If
                                            If endSlice < 0 Then
                                                'CHECK IF THE CONNECTION POINT IS INSIDE THE SURFACE
                                                pointX = section.Supports2(supportIndex).BaseOffset - Math.Cos(angle) * section.Supports2(supportIndex).Lfree
                                                pointZ = section.Supports2(supportIndex).Elevation - Math.Sin(angle) * section.Supports2(supportIndex).Lfree
                                                ' The slice holding the free-length end is searched
                                                ' in Me.Slices, and a negative result means no slice
                                                ' contains the point.
                                                tiebackSlice = ReturnSliceIndexAtPoint(Me.Slices, pointX, pointZ)
                                                If tiebackSlice >= 0 Then
                                                    ' The negated force balances the wall load placed
                                                    ' above.
                                                    analysis.Slices(tiebackSlice).Force_GenerateMomentsForcesToSlices(-force, pointX, pointZ, forceAngle, DR_Side, True)
                                                Else
                                                    'DO NOTHING - CONNECTION POINT IS BEYOND THE SURFACE
                                                End If
                                            Else
                                                pointX = section.Supports2(supportIndex).BaseOffset - Math.Cos(angle) * section.Supports2(supportIndex).Lfree
                                                pointZ = section.Supports2(supportIndex).Elevation - Math.Sin(angle) * section.Supports2(supportIndex).Lfree
                                                analysis.Slices(endSlice).Force_GenerateMomentsForcesToSlices(-force, pointX, pointZ, forceAngle, DR_Side, True)
                                            End If
                                        ' Type 2 matches types 1 and 3, but without the
                                        ' opposite-wall lookup.
                                        Case 2
                                            angle = section.Supports2(supportIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                            forceAngle = angle + BinaryResources.GetDouble(10)
                                            Select Case searchSettings.SUP_Type
                                                Case 0
                                                    force = section.Supports2(supportIndex).AxialForces(stage)
                                                Case 1
                                                    force = section.Supports2(supportIndex).Pall(stage)
                                                Case 2
                                                    force = section.Supports2(supportIndex).Pult(stage)
                                            End Select
                                            force = force / section.Supports2(supportIndex).Spacing
                                            analysis.Slices(wallSlice).Force_GenerateMomentsForcesToSlices(force, section.Supports2(supportIndex).BaseOffset, section.Supports2(supportIndex).Elevation, angle, DR_Side, True)
                                            pointX = section.Supports2(supportIndex).BaseOffset - Math.Cos(angle) * section.Supports2(supportIndex).Lfree
                                            pointZ = section.Supports2(supportIndex).Elevation - Math.Sin(angle) * section.Supports2(supportIndex).Lfree
                                            tiebackSlice = ReturnSliceIndexAtPoint(Me.Slices, pointX, pointZ)
                                            If tiebackSlice >= 0 Then
                                                analysis.Slices(tiebackSlice).Force_GenerateMomentsForcesToSlices(-force, pointX, pointZ, forceAngle, DR_Side, True)
                                            Else
                                                'DO NOTHING -- NO INTERSECT FOUND WITH THE SURFACE
                                            End If
                                        ' The face pressure always uses AxialForces, whatever
                                        ' SUP_Type is, and is applied at the angle GetDouble(8).
                                        Case 4
                                            'APPLIED FACE PRESSURE
                                            force = section.Supports2(supportIndex).AxialForces(stage) / section.Supports2(supportIndex).Spacing
                                            analysis.Slices(wallSlice).Force_GenerateMomentsForcesToSlices(force, section.Supports2(supportIndex).BaseOffset, section.Supports2(supportIndex).Elevation, BinaryResources.GetDouble(8), DR_Side, True)
                                        ' Water face pressure is handled the same way as the
                                        ' applied face pressure.
                                        Case 5
                                            'WATER FACE PRESSURE
                                            force = section.Supports2(supportIndex).AxialForces(stage) / section.Supports2(supportIndex).Spacing
                                            analysis.Slices(wallSlice).Force_GenerateMomentsForcesToSlices(force, section.Supports2(supportIndex).BaseOffset, section.Supports2(supportIndex).Elevation, BinaryResources.GetDouble(8), DR_Side, True)
                                        Case 8, 9, 10
                                            'MSE REINFORCEMENT
                                            angle = section.Supports2(supportIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                            forceAngle = angle + BinaryResources.GetDouble(10)
                                            Select Case searchSettings.SUP_Type
                                                Case 0
                                                    force = section.Supports2(supportIndex).AxialForces(stage)
                                                Case 1
                                                    force = section.Supports2(supportIndex).Pall(stage)
                                                Case 2
                                                    force = section.Supports2(supportIndex).Pult(stage)
                                            End Select
                                            force = -force / section.Supports2(supportIndex).Spacing
                                            ' CAP_MSE_Reinforcement_Tension returns the tension
                                            ' along with the point, slice and reverseFlag used
                                            ' when the load is applied below.
                                            tension = CAP_MSE_Reinforcement_Tension(stage, section.Supports2(supportIndex), analysis, boringData, auxValue1, auxValue2, DR_Side, soilLayers, codeSet, section, pointX, pointZ, tiebackSlice, reverseFlag, reinforcementIndex)
                                            connectionStrength = section.Supports2(supportIndex).ReturnMSEfaceConnectionStrength(stage)
                                            connectionStrengthUlt = section.Supports2(supportIndex).ReturnMSEfaceConnectionStrengthULT(stage)
                                            ' Reinforcement is loaded only when it has a slice and
                                            ' its tension exceeds GetDouble(8).
                                            If tiebackSlice >= 0 And tension > BinaryResources.GetDouble(8) Then
                                                Select Case searchSettings.SUP_Type
                                                    Case 0
                                                        capacity = section.Supports2(supportIndex).AxialForces(stage)
                                                        tiebackRatio = tension / section.Supports2(supportIndex).ChildSupports(stage).f(0)
                                                        If connectionStrength > BinaryResources.GetDouble(8) Then
                                                            ' When the connection strength exceeds GetDouble(8),
                                                            ' the capacity is capped at that strength plus f(0)
                                                            ' minus f at the slice index. Example: 30 + (50 -
                                                            ' 20) caps it at 60.
                                                            capacity = Math.Min(connectionStrength + (section.Supports2(supportIndex).ChildSupports(stage).f(0) - section.Supports2(supportIndex).ChildSupports(stage).f(tiebackSlice)), capacity)
                                                        End If
                                                    Case 1
                                                        capacity = section.Supports2(supportIndex).PallSTR(stage)
                                                        ' The allowable structural value is capped by
                                                        ' tension / FS_GEO. Example: tension 90 and FS_GEO
                                                        ' 1.5 give 60.
                                                        capacity = Math.Min(capacity, tension / section.Supports2(supportIndex).FS_GEO(stage))
                                                        If connectionStrength > BinaryResources.GetDouble(8) Then
                                                            capacity = Math.Min(connectionStrength + (section.Supports2(supportIndex).ChildSupports(stage).f(0) - section.Supports2(supportIndex).ChildSupports(stage).f(tiebackSlice)), capacity)
                                                        End If
                                                    Case 2
                                                        capacity = section.Supports2(supportIndex).PultSTR(stage)
                                                        capacity = Math.Min(capacity, tension)
                                                        If connectionStrengthUlt > BinaryResources.GetDouble(8) Then
                                                            ' The ultimate case uses the ultimate connection
                                                            ' strength for its cap.
                                                            capacity = Math.Min(connectionStrengthUlt + (section.Supports2(supportIndex).ChildSupports(stage).f(0) - section.Supports2(supportIndex).ChildSupports(stage).f(tiebackSlice)), capacity)
                                                        End If
                                                End Select
                                                ' The capped capacity is negated and spread over
                                                ' Spacing, as for tiebacks.
                                                capacity = -capacity / section.Supports2(supportIndex).Spacing
                                                angle = angle + BinaryResources.GetDouble(10)
                                                ' The load is applied with forceAngle and the
                                                ' reverseFlag returned by
                                                ' CAP_MSE_Reinforcement_Tension.
                                                analysis.Slices(tiebackSlice).Force_GenerateMomentsForcesToSlices(capacity, pointX, pointZ, forceAngle, DR_Side, reverseFlag)
                                            Else
                                                'UNDEFINED SUPPORT / OUTSIDE
                                            End If
                                    End Select
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        ' Throw without an argument rethrows the same exception with its original
                        ' stack trace. Loads already placed on slices stay in place.
                        Throw
                    End Try
                End If
            End If
        End Sub

    End Class
End Module
