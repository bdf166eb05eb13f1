Partial Friend Module SlopeStability2

    Partial Public Class Slice
        '
        '
        Public Function IntegrateSideResistance(ByRef mode As Double, ByRef cohesionCap As Double, ByRef cohesionFactor As Double, ByRef frictionSum As Double, ByRef cohesionSum As Double) As Double
            ' Sums side resistance over both sides like IntegrateSideResistance_OLD, but indices
            ' start at zero and each segment is also weighted by the sum of its two points'
            ' tributary widths. SideSliceSetTribDX must fill LeftTribDX and RightTribDX first.
            ' After PassSideParameters, the receiving side's TribDX array is all zero until then,
            ' so every segment on that side adds nothing.
            Dim index As Integer
            Dim nextIndex As Integer
            Dim upper As Integer
            Dim stressLeft As Double
            Dim stressRight As Double
            ' Both outputs are reset here, so any values passed in are ignored. On return each
            ' holds its scaled part, and the function returns their sum.
            frictionSum = 0.0R
            cohesionSum = 0.0R
            ' A LeftSliceX of Nothing throws here. The loop needs at least two points (upper above
            ' zero), so a single point adds nothing.
            upper = LeftSliceX.GetUpperBound(0)
            If upper > 0 Then
                For index = 0 To upper - 1
                    nextIndex = index + 1
                    stressLeft = CohesionValues(index)
                    stressRight = CohesionValues(nextIndex)
                    ' Only when mode equals this constant exactly are the per-point CohesionValues
                    ' capped at cohesionCap. The friction term then uses the capped values.
                    If mode = BinaryResources.GetDouble(3) Then
                        stressLeft = Math.Min(stressLeft, cohesionCap)
                        stressRight = Math.Min(stressRight, cohesionCap)
                    End If
                    ' Each segment adds (x_i − x_next) × (sum of the two end products) × (TribDX_i
                    ' + TribDX_next). Example: x 2.0 and 1.5, Forces 10 and 10, values 1 and 1,
                    ' friction with tangent 0.5, TribDX 1 and 1: each product is 5, so 0.5 × 10 ×
                    ' 2 = 10 before scaling.
                    frictionSum = frictionSum + (LeftSliceX(index) - LeftSliceX(nextIndex)) * (Forces(index) * stressLeft * Math.Tan(LeftFriction(index)) + Forces(nextIndex) * stressRight * Math.Tan(LeftFriction(nextIndex))) * (LeftTribDX(index) + LeftTribDX(nextIndex))
                    ' The segment sign follows the coordinate order: decreasing x gives positive
                    ' additions. Example: x 2.0 and 1.5, LeftCohesionArray 10 and 12, TribDX 1 and
                    ' 1 adds 0.5 × 22 × 2 = 22.
                    cohesionSum = cohesionSum + (LeftSliceX(index) - LeftSliceX(nextIndex)) * (LeftCohesionArray(index) + LeftCohesionArray(nextIndex)) * (LeftTribDX(index) + LeftTribDX(nextIndex))
                Next index
            End If
            ' The right side adds into the same totals. It uses RightSoilCohesion,
            ' CohesionValuesRight, RightFriction and Pressures, which PassSideParameters pairs
            ' with Forces, CohesionValues, LeftFriction and LeftCohesionArray.
            upper = RightSliceX.GetUpperBound(0)
            If upper > 0 Then
                For index = 0 To upper - 1
                    nextIndex = index + 1
                    stressLeft = CohesionValuesRight(index)
                    stressRight = CohesionValuesRight(nextIndex)
                    If mode = BinaryResources.GetDouble(3) Then
                        stressLeft = Math.Min(stressLeft, cohesionCap)
                        stressRight = Math.Min(stressRight, cohesionCap)
                    End If
                    frictionSum = frictionSum + (RightSliceX(index) - RightSliceX(nextIndex)) * (RightSoilCohesion(index) * stressLeft * Math.Tan(RightFriction(index)) + RightSoilCohesion(nextIndex) * stressRight * Math.Tan(RightFriction(nextIndex))) * (RightTribDX(index) + RightTribDX(nextIndex))
                    cohesionSum = cohesionSum + (RightSliceX(index) - RightSliceX(nextIndex)) * (Pressures(index) + Pressures(nextIndex)) * (RightTribDX(index) + RightTribDX(nextIndex))
                Next index
            End If
            ' Both parts share one scale constant, and only the cohesion part is multiplied by
            ' cohesionFactor. DeltaX enters only through the tributary widths, which
            ' SideSliceTribDX derives from it.
            frictionSum = frictionSum * BinaryResources.GetDouble(1)
            cohesionSum = cohesionSum * (BinaryResources.GetDouble(1) * cohesionFactor)
            Return frictionSum + cohesionSum
        End Function
        '
        'Evaluates the fluid pressure at the bottom
        Public Function FluidForceAtBase(ByRef waterLevel As Double, ByRef unitWeight As Double, ByRef factor As Double) As Double
            ' Integrates water pressure over the vertical rise of the base, between its end
            ' elevations BottomLeftY and BottomLevel. It does not use the sloping base length.
            Dim upper As Double = Me.BottomLeftY
            Dim lower As Double = BottomLevel
            ' The ends may arrive in either order. The swap makes upper the higher one, so both
            ' depths below are non-negative.
            If upper < lower Then
                GeometryHelpers.SwapValues(upper, lower)
            End If
            ' Water at or below the lower end reaches none of the base, so the force is zero.
            If waterLevel <= lower Then
                Return 0.0R
            End If
            ' When the water lies between the ends, only the submerged part counts: upper drops to
            ' the water level, making its depth zero.
            If waterLevel < upper Then
                upper = waterLevel
            End If
            Dim depthUpper As Double = waterLevel - upper
            Dim depthLower As Double = waterLevel - lower
            ' Pressure grows linearly with depth, so the height times the sum of the two end
            ' depths is taken, then divided by a constant. Example: unitWeight 10, ends 4 and 6,
            ' water 10 gives depths 4 and 6, so 10 × 2 × 10 = 200 before the division. Water 5
            ' clips upper to 5 and gives 10 × 1 × 1 = 10.
            Return unitWeight * (upper - lower) * (depthUpper + depthLower) / BinaryResources.GetDouble(11)
        End Function
        '
        Public Function CalculateQn(ByRef other As Slice) As Double
            ' Reads almost every value from other; only AuxiliaryLoad comes from this slice. The
            ' bracketed load sum is resolved by cos(Gap). Then BaseShearForce and BaseLoad ×
            ' sin(Gap) are subtracted, and (ExtraLoadX − BottomShift) × DR_Side × sin(Gap) is
            ' added. LoadFactor is reduced by the fraction Anchor. Example: with Gap 0 the sine
            ' terms vanish and the result is the bracket minus BaseShearForce.
            Return ((other.ExternalLoad + Me.AuxiliaryLoad) * Math.Cos(other.ForceInclination) + other.LoadFactor * (1.0R - other.Anchor) + other.BottomWaterForce + other.ExternalForceB - other.DR_Side * other.InterSliceForceLeft + other.DR_Side * other.LeftLoad) * Math.Cos(other.Gap) - other.BaseShearForce - other.BaseLoad * Math.Sin(other.Gap) + (other.ExtraLoadX - other.BottomShift) * other.DR_Side * Math.Sin(other.Gap)
        End Function
        '
        Public Sub SetCosAnSinAn()
            ' Caches the values every SetSliceForceBalance variant reads, so call this before them
            ' and again after BaseAngle or FrictionAngle changes. ArrowLength receives the sine of
            ' BaseAngle and Load the tangent of FrictionAngle, and the force-balance code reads
            ' them under these names. Angles are in radians.
            CosBaseAngle = Math.Cos(BaseAngle)
            ArrowLength = Math.Sin(BaseAngle)
            Load = Math.Tan(FrictionAngle)
        End Sub
        '
        Public Sub SetSliceForceBalance(ByRef direction As Integer, ByRef safetyFactor As Double, ByRef solveLeft As Boolean)
            ' Solves the slice's force balance for one unknown side force at a trial safetyFactor.
            ' With solveLeft False it computes BottomShift from ExtraLoadX and
            ' InterSliceForceLeft, then sets LeftLoad from it through Bulge. With solveLeft True
            ' it computes ExtraLoadX from BottomShift and LeftLoad, then sets InterSliceForceLeft
            ' through CoefficientLeft. A zero safetyFactor makes the terms infinite.
            Dim denominator As Double
            Dim slopeTerm As Double
            Dim shearTerm As Double
            Dim normalTerm As Double
            Dim resultant As Double
            Dim verticalTerm As Double
            ' The sign of this value picks the branch. Example: BaseAngle 45°, Load 1,
            ' safetyFactor 1 gives almost zero for direction 1, and rounding decides whether the
            ' exact-zero branch is reached. Direction −1 gives about 1.414, and direction 1 with
            ' safetyFactor 0.5 gives about −0.707.
            denominator = CosBaseAngle - direction * Load * ArrowLength / safetyFactor
            ' Both terms take the cohesion force Cohesion2 × Length, divide it by safetyFactor and
            ' resolve it by the base sine or cosine. Both carry the direction sign.
            shearTerm = direction * Cohesion2 * Length * ArrowLength / safetyFactor
            normalTerm = direction * Cohesion2 * Length * CosBaseAngle / safetyFactor
            ' The positive and negative branches differ only in the sign of the (Heave +
            ' shearTerm) term inside resultant.
            If denominator > 0.0R Then
                slopeTerm = ArrowLength + direction * Load * CosBaseAngle / safetyFactor
                resultant = RestoringForce + normalTerm + (Heave + shearTerm) * slopeTerm / denominator
                If Not solveLeft Then
                    ' Example, BaseAngle 0, direction 1, Load 0.5, safetyFactor 1: denominator is
                    ' 1, slopeTerm 0.5 and shearTerm 0. So resultant = RestoringForce + Cohesion2
                    ' × Length + 0.5 × Heave, and BottomShift = (resultant + ExtraLoadX + 0.5 ×
                    ' InterSliceForceLeft) / (1 + 0.5 × Bulge).
                    BottomShift = (resultant + ExtraLoadX + InterSliceForceLeft * slopeTerm / denominator) / (1.0R + slopeTerm * Bulge)
                    LeftLoad = BottomShift * Bulge
                Else
                    ' The same balance is rearranged for ExtraLoadX. The result is infinite or NaN
                    ' when slopeTerm × CoefficientLeft equals 1.
                    ExtraLoadX = (BottomShift + LeftLoad * slopeTerm / denominator - resultant) / (1.0R - slopeTerm * CoefficientLeft)
                    InterSliceForceLeft = ExtraLoadX * CoefficientLeft
                End If
            Else
                If denominator < 0.0R Then
                    slopeTerm = ArrowLength + direction * Load * CosBaseAngle / safetyFactor
                    resultant = RestoringForce + normalTerm - (Heave + shearTerm) * slopeTerm / denominator
                    If Not solveLeft Then
                        BottomShift = (resultant + ExtraLoadX + InterSliceForceLeft * slopeTerm / denominator) / (1.0R + slopeTerm * Bulge)
                        LeftLoad = BottomShift * Bulge
                    Else
                        ExtraLoadX = (BottomShift + LeftLoad * slopeTerm / denominator - resultant) / (1.0R - slopeTerm * CoefficientLeft)
                        InterSliceForceLeft = ExtraLoadX * CoefficientLeft
                    End If
                Else
                    ' An exactly zero denominator switches to a form divided by CosBaseAngle that
                    ' uses the tangent of BaseAngle. This branch sets only BottomShift or
                    ' ExtraLoadX; LeftLoad and InterSliceForceLeft keep their previous values
                    ' unless the Catch runs.
                    verticalTerm = (Heave + shearTerm) / CosBaseAngle
                    resultant = RestoringForce + normalTerm + ArrowLength * verticalTerm
                    Try
                        If Not solveLeft Then
                            BottomShift = (ExtraLoadX - Math.Tan(BaseAngle) * InterSliceForceLeft - resultant) / (1.0R - Math.Tan(BaseAngle) * Bulge)
                        Else
                            ExtraLoadX = (resultant + BottomShift - Math.Tan(BaseAngle) * LeftLoad) / (1.0R + Math.Tan(BaseAngle) * CoefficientLeft)
                        End If
                    Catch ex As Exception
                        ' On an exception the solved pair is set to zero, and the exception itself
                        ' is discarded.
                        If Not solveLeft Then
                            BottomShift = 0.0R
                            LeftLoad = 0.0R
                        Else
                            ExtraLoadX = 0.0R
                            InterSliceForceLeft = 0.0R
                        End If
                    End Try
                End If
            End If
        End Sub
        '
        Public Sub SetSliceForceBalancePassive(ByRef direction As Integer, ByRef safetyFactor As Double, ByRef solveLeft As Boolean)
            ' Passive counterpart of SetSliceForceBalance, with the same branches and solveLeft
            ' roles. In this version normalTerm has no direction sign and the left solve adds
            ' resultant instead of subtracting it. The positive branch also updates Area and
            ' EffectiveForce.
            Dim denominator As Double
            Dim slopeTerm As Double
            Dim shearTerm As Double
            Dim normalTerm As Double
            Dim resultant As Double
            Dim verticalTerm As Double
            denominator = CosBaseAngle - direction * Load * ArrowLength / safetyFactor
            shearTerm = direction * Cohesion2 * Length * ArrowLength / safetyFactor
            normalTerm = Cohesion2 * Length * CosBaseAngle / safetyFactor
            ' Computed once for all branches, with the direction sign on the sine term alone.
            ' Example: BaseAngle 0, Load 0.5, safetyFactor 1 gives slopeTerm 0.5 for either
            ' direction.
            slopeTerm = direction * ArrowLength + Load * CosBaseAngle / safetyFactor
            If denominator > 0.0R Then
                resultant = RestoringForce + normalTerm + (Heave + shearTerm) * slopeTerm / denominator
                If Not solveLeft Then
                    BottomShift = (resultant + ExtraLoadX + InterSliceForceLeft * slopeTerm / denominator) / (1.0R + slopeTerm * Bulge)
                    LeftLoad = BottomShift * Bulge
                Else
                    ExtraLoadX = (resultant + BottomShift + LeftLoad * slopeTerm / denominator) / (1.0R - slopeTerm * CoefficientLeft)
                    InterSliceForceLeft = ExtraLoadX * CoefficientLeft
                End If
                ' Area and EffectiveForce are written only in this branch, so the other branches
                ' leave their previous values. Area divides Heave plus shearTerm, less LeftLoad,
                ' plus InterSliceForceLeft, by denominator. EffectiveForce adds Area × Load /
                ' safetyFactor to normalTerm.
                Area = (Heave + shearTerm - LeftLoad + InterSliceForceLeft) / denominator
                Me.EffectiveForce = normalTerm + Me.Area * Load / safetyFactor
            Else
                If denominator < 0.0R Then
                    ' A zero Load is replaced by 1 in the divisor, so a zero tangent does not
                    ' remove the slopeTerm/denominator part of the divisor.
                    Dim tangent As Double = Me.Load
                    If tangent = 0.0R Then
                        tangent = 1.0R
                    End If
                    Dim divisor As Double = 1.0R + slopeTerm * tangent / denominator
                    resultant = (normalTerm + (Heave + shearTerm) * slopeTerm / denominator) / divisor
                    If Not solveLeft Then
                        BottomShift = (resultant + ExtraLoadX + InterSliceForceLeft * slopeTerm / denominator) / (1.0R + slopeTerm * Bulge)
                        LeftLoad = BottomShift * Bulge
                    Else
                        ExtraLoadX = (resultant + BottomShift + LeftLoad * slopeTerm / denominator) / (1.0R - slopeTerm * CoefficientLeft)
                        InterSliceForceLeft = ExtraLoadX * CoefficientLeft
                    End If
                    ' The forces left in place come from this second solve. The full resultant is
                    ' recomputed and only its magnitude, scaled by a constant, enters the solve,
                    ' so its sign does not carry through.
                    resultant = RestoringForce + normalTerm + (Heave + shearTerm) * slopeTerm / denominator
                    resultant = Math.Abs(resultant) * BinaryResources.GetDouble(88)
                    If Not solveLeft Then
                        BottomShift = (resultant + ExtraLoadX + InterSliceForceLeft * slopeTerm / denominator) / (1.0R + slopeTerm * Bulge)
                        LeftLoad = BottomShift * Bulge
                    Else
                        ' As in this method's positive branch, resultant is added in the left
                        ' solve.
                        ExtraLoadX = (BottomShift + LeftLoad * slopeTerm / denominator + resultant) / (1.0R - slopeTerm * CoefficientLeft)
                        InterSliceForceLeft = ExtraLoadX * CoefficientLeft
                    End If
                Else
                    ' This zero-denominator case matches SetSliceForceBalance, including the Catch
                    ' that zeroes the solved pair.
                    verticalTerm = (Heave + shearTerm) / CosBaseAngle
                    resultant = RestoringForce + normalTerm + ArrowLength * verticalTerm
                    Try
                        If Not solveLeft Then
                            BottomShift = (ExtraLoadX - Math.Tan(BaseAngle) * InterSliceForceLeft - resultant) / (1.0R - Math.Tan(BaseAngle) * Bulge)
                        Else
                            ExtraLoadX = (resultant + BottomShift - Math.Tan(BaseAngle) * LeftLoad) / (1.0R + Math.Tan(BaseAngle) * CoefficientLeft)
                        End If
                    Catch ex As Exception
                        If Not solveLeft Then
                            BottomShift = 0.0R
                            LeftLoad = 0.0R
                        Else
                            ExtraLoadX = 0.0R
                            InterSliceForceLeft = 0.0R
                        End If
                    End Try
                End If
            End If
        End Sub
        '
        Public Sub SetSliceForceBalance3D(ByRef direction As Integer, ByRef safetyFactor As Double, ByRef solveLeft As Boolean, ByRef width As Double)
            ' Same as SetSliceForceBalance, except that the cohesion force gains a constant times
            ' ConfinementDepth / width before it is resolved into shearTerm and normalTerm. With
            ' Double division, a zero width makes both terms infinite or NaN.
            Dim denominator As Double
            Dim slopeTerm As Double
            Dim shearTerm As Double
            Dim normalTerm As Double
            Dim resultant As Double
            Dim verticalTerm As Double
            '
            denominator = CosBaseAngle - direction * Load * ArrowLength / safetyFactor
            ' Example: Cohesion2 10, Length 2 and ConfinementDepth 0 leave 20 as in the 2D method.
            ' A positive ConfinementDepth raises it, more for a narrower width.
            shearTerm = direction * (Cohesion2 * Length + BinaryResources.GetDouble(11) * ConfinementDepth / width) * ArrowLength / safetyFactor
            normalTerm = direction * (Cohesion2 * Length + BinaryResources.GetDouble(11) * ConfinementDepth / width) * CosBaseAngle / safetyFactor
            '
            If denominator > 0.0R Then
                slopeTerm = ArrowLength + direction * Load * CosBaseAngle / safetyFactor
                resultant = RestoringForce + normalTerm + (Heave + shearTerm) * slopeTerm / denominator
                If Not solveLeft Then
                    BottomShift = (resultant + ExtraLoadX + InterSliceForceLeft * slopeTerm / denominator) / (1.0R + slopeTerm * Bulge)
                    LeftLoad = BottomShift * Bulge
                Else
                    ExtraLoadX = (BottomShift + LeftLoad * slopeTerm / denominator - resultant) / (1.0R - slopeTerm * CoefficientLeft)
                    InterSliceForceLeft = ExtraLoadX * CoefficientLeft
                End If
            Else
                If denominator < 0.0R Then
                    slopeTerm = ArrowLength + direction * Load * CosBaseAngle / safetyFactor
                    resultant = RestoringForce + normalTerm - (Heave + shearTerm) * slopeTerm / denominator
                    If Not solveLeft Then
                        BottomShift = (resultant + ExtraLoadX + InterSliceForceLeft * slopeTerm / denominator) / (1.0R + slopeTerm * Bulge)
                        LeftLoad = BottomShift * Bulge
                    Else
                        ExtraLoadX = (BottomShift + LeftLoad * slopeTerm / denominator - resultant) / (1.0R - slopeTerm * CoefficientLeft)
                        InterSliceForceLeft = ExtraLoadX * CoefficientLeft
                    End If
                Else
                    verticalTerm = (Heave + shearTerm) / CosBaseAngle
                    resultant = RestoringForce + normalTerm + ArrowLength * verticalTerm
                    Try
                        If Not solveLeft Then
                            BottomShift = (ExtraLoadX - Math.Tan(BaseAngle) * InterSliceForceLeft - resultant) / (1.0R - Math.Tan(BaseAngle) * Bulge)
                        Else
                            ExtraLoadX = (resultant + BottomShift - Math.Tan(BaseAngle) * LeftLoad) / (1.0R + Math.Tan(BaseAngle) * CoefficientLeft)
                        End If
                    Catch ex As Exception
                        If Not solveLeft Then
                            BottomShift = 0.0R
                            LeftLoad = 0.0R
                        Else
                            ExtraLoadX = 0.0R
                            InterSliceForceLeft = 0.0R
                        End If
                    End Try
                End If
            End If
        End Sub
        '
        Public Sub SetSliceForceBalancePassive3D(ByRef direction As Integer, ByRef safetyFactor As Double, ByRef solveLeft As Boolean, ByRef width As Double)
            ' Combines the width-dependent cohesion term of SetSliceForceBalance3D with the
            ' passive rules of SetSliceForceBalancePassive, including the Area and EffectiveForce
            ' update in the positive branch only.
            Dim denominator As Double
            Dim slopeTerm As Double
            Dim shearTerm As Double
            Dim normalTerm As Double
            Dim resultant As Double
            Dim verticalTerm As Double
            '
            denominator = CosBaseAngle - direction * Load * ArrowLength / safetyFactor
            shearTerm = direction * (Cohesion2 * Length + BinaryResources.GetDouble(11) * ConfinementDepth / width) * ArrowLength / safetyFactor
            normalTerm = (Cohesion2 * Length + BinaryResources.GetDouble(11) * ConfinementDepth / width) * CosBaseAngle / safetyFactor
            slopeTerm = direction * ArrowLength + Load * CosBaseAngle / safetyFactor
            If denominator > 0.0R Then
                resultant = RestoringForce + normalTerm + (Heave + shearTerm) * slopeTerm / denominator
                If Not solveLeft Then
                    BottomShift = (resultant + ExtraLoadX + InterSliceForceLeft * slopeTerm / denominator) / (1.0R + slopeTerm * Bulge)
                    LeftLoad = BottomShift * Bulge
                Else
                    ExtraLoadX = (resultant + BottomShift + LeftLoad * slopeTerm / denominator) / (1.0R - slopeTerm * CoefficientLeft)
                    InterSliceForceLeft = ExtraLoadX * CoefficientLeft
                End If
                Area = (Heave + shearTerm - LeftLoad + InterSliceForceLeft) / denominator
                Me.EffectiveForce = normalTerm + Me.Area * Load / safetyFactor
            Else
                If denominator < 0.0R Then
                    Dim tangent As Double = Me.Load
                    If tangent = 0.0R Then
                        tangent = 1.0R
                    End If
                    Dim divisor As Double = 1.0R + slopeTerm * tangent / denominator
                    resultant = (normalTerm + (Heave + shearTerm) * slopeTerm / denominator) / divisor
                    If Not solveLeft Then
                        BottomShift = (resultant + ExtraLoadX + InterSliceForceLeft * slopeTerm / denominator) / (1.0R + slopeTerm * Bulge)
                        LeftLoad = BottomShift * Bulge
                    Else
                        ExtraLoadX = (resultant + BottomShift + LeftLoad * slopeTerm / denominator) / (1.0R - slopeTerm * CoefficientLeft)
                        InterSliceForceLeft = ExtraLoadX * CoefficientLeft
                    End If
                    resultant = RestoringForce + normalTerm + (Heave + shearTerm) * slopeTerm / denominator
                    resultant = Math.Abs(resultant) * BinaryResources.GetDouble(88)
                    If Not solveLeft Then
                        BottomShift = (resultant + ExtraLoadX + InterSliceForceLeft * slopeTerm / denominator) / (1.0R + slopeTerm * Bulge)
                        LeftLoad = BottomShift * Bulge
                    Else
                        ExtraLoadX = (BottomShift + LeftLoad * slopeTerm / denominator + resultant) / (1.0R - slopeTerm * CoefficientLeft)
                        InterSliceForceLeft = ExtraLoadX * CoefficientLeft
                    End If
                Else
                    verticalTerm = (Heave + shearTerm) / CosBaseAngle
                    resultant = RestoringForce + normalTerm + ArrowLength * verticalTerm
                    Try
                        If Not solveLeft Then
                            BottomShift = (ExtraLoadX - Math.Tan(BaseAngle) * InterSliceForceLeft - resultant) / (1.0R - Math.Tan(BaseAngle) * Bulge)
                        Else
                            ExtraLoadX = (resultant + BottomShift - Math.Tan(BaseAngle) * LeftLoad) / (1.0R + Math.Tan(BaseAngle) * CoefficientLeft)
                        End If
                    Catch ex As Exception
                        If Not solveLeft Then
                            BottomShift = 0.0R
                            LeftLoad = 0.0R
                        Else
                            ExtraLoadX = 0.0R
                            InterSliceForceLeft = 0.0R
                        End If
                    End Try
                End If
            End If
        End Sub
        '
        Private Sub Adjust_RTwallIntersection(ByRef wall As WallStressCalculator.WallData, ByRef materials As MaterialRoutines.Material(), ByRef project As ProjectInfoHelper.ProjectInfo2)
            ' When the base crosses the wall outline, one addition goes into both LeftC and
            ' Acceleration, and IsActive3 is set. GetHoekBrownStrengthBase starts leftStrength and
            ' rightStrength from LeftC and Acceleration. A second call adds the amount again, and
            ' wall.ConcMatIndex must be a valid index into materials.
            If InterectsWithRTwall(wall) Then
                ' The addition scales the concrete's compressive strength by project.Ratio and a
                ' power of project.Scale, then by a constant.
                Dim addition As Double = materials(wall.ConcMatIndex).CompressiveStrength * project.Ratio * Math.Pow(project.Scale, BinaryResources.GetDouble(11)) * BinaryResources.GetDouble(60)
                LeftC += addition
                Acceleration += addition
                IsActive3 = True
            End If
        End Sub
        '
        ' True when the slice base, from (LeftX, BottomLeftY) to (RightX, BottomLevel), runs through the
        ' real-time wall's outline (its NodeX/NodeY polygon): one of its ends or its middle lies inside.
        Private Function InterectsWithRTwall(ByRef wall As WallStressCalculator.WallData) As Boolean
            ' Fewer than three nodes enclose no area, so no point can be inside. A NodeX of
            ' Nothing throws here.
            If wall.NodeX.Length < 3 Then Return False
            For k As Integer = 0 To 2
                ' VB's / is floating-point division, so k/2 gives 0, 0.5 and 1. Example: LeftX 2
                ' and RightX 6 test x 2, 4 and 6. A base that crosses the outline with none of
                ' these three points inside returns False.
                Dim x As Double = LeftX + (RightX - LeftX) * k / 2
                Dim y As Double = BottomLeftY + (BottomLevel - BottomLeftY) * k / 2
                If GeometryHelpers.PointInPolygon(wall.NodeX, wall.NodeY, x, y) Then Return True
            Next
            Return False
        End Function
        '
        Public Function GetHoekBrownStrengthBase_SHEARONLY(ByRef combinedStrength As Double, ByRef normalForce As Double, ByRef leftStrength As Double, ByRef rightStrength As Double) As Double
            ' leftStrength and rightStrength are always overwritten, first with LeftC and
            ' Acceleration and then, for each nonlinear side, with ReturnShearStrengthBase. With
            ' neither side nonlinear the result is combinedStrength unchanged.
            Dim result As Double
            '
            leftStrength = LeftC
            rightStrength = Acceleration
            '
            Dim leftNonLinear As Boolean
            ' A side is nonlinear only when its mode field equals 5 and its second field is at
            ' least 1. The left side checks FirstMode and EndNode, the right side Iteration and
            ' Phase.
            If Me.FirstMode = 5 AndAlso Me.EndNode >= 1 Then leftNonLinear = True
            Dim rightNonLinear As Boolean
            If Me.Iteration = 5 AndAlso Me.Phase >= 1 Then rightNonLinear = True
            '
            If leftNonLinear = False And rightNonLinear = False Then
                result = combinedStrength
            Else
                '   Left
                If leftNonLinear = True Then
                    ' normalForce is split between the sides in the ratio Capacity : Demand and
                    ' divided by Length. Example: Capacity 3, Demand 1, normalForce 40 and Length
                    ' 2 give 15 on the left and 5 on the right. A zero Capacity + Demand gives NaN
                    ' or infinity.
                    Dim leftWidth As Double = (Capacity / (Capacity + Demand) * normalForce) / Me.Length
                    ' A nonlinear side also sets a field to zero: Depth for the left,
                    ' RightBaseAngle for the right.
                    Depth = 0.0R
                    leftStrength = RockShearModels.ShearStrength.ReturnShearStrengthBase(LeftRockQu, Cohesion, Density, leftWidth, LeftGsi, EndNode, LeftMi, LeftDhb)
                End If
                '
                '   Right
                If rightNonLinear = True Then
                    Dim rightWidth As Double = (Demand / (Capacity + Demand) * normalForce) / Me.Length
                    RightBaseAngle = 0.0R
                    rightStrength = RockShearModels.ShearStrength.ReturnShearStrengthBase(Energy, Alpha, Beta, rightWidth, Gamma3, Phase, Delta, Epsilon)
                End If
                ' Both side strengths share one constant weight and are multiplied by Length. A
                ' side that is not nonlinear still contributes its LeftC or Acceleration value.
                result = BinaryResources.GetDouble(17) * (leftStrength + rightStrength) * Length
            End If
            Return result
        End Function
        '
        Public Function GetHoekBrownStrengthBase(ByRef combinedStrength As Double, ByRef normalForce As Double, ByRef leftStrength As Double, ByRef rightStrength As Double, ByRef leftPhi As Double, ByRef rightPhi As Double) As Double
            ' Like the shear-only form, but each nonlinear side passes its phi and strength to
            ' SetMohrCoulombFromS3 with its own parameters, and a friction term is added. For a
            ' side that is not nonlinear, its phi is whatever the caller passed in.
            Dim result As Double
            '
            leftStrength = LeftC
            rightStrength = Acceleration
            '
            Dim leftNonLinear As Boolean
            If Me.FirstMode = 5 AndAlso Me.EndNode >= 1 Then leftNonLinear = True
            Dim rightNonLinear As Boolean
            If Me.Iteration = 5 AndAlso Me.Phase >= 1 Then rightNonLinear = True
            '
            If leftNonLinear = False And rightNonLinear = False Then
                result = combinedStrength
            Else
                '   Left
                If leftNonLinear = True Then
                    Dim leftWidth As Double = (Capacity / (Capacity + Demand) * normalForce) / Me.Length
                    RockShearModels.ShearStrength.SetMohrCoulombFromS3(leftPhi, leftStrength, Friction, Cohesion, Density, LeftRockQu, leftWidth, LeftMi)
                End If
                '
                '   Right
                If rightNonLinear = True Then
                    Dim rightWidth As Double = (Demand / (Capacity + Demand) * normalForce) / Me.Length
                    RockShearModels.ShearStrength.SetMohrCoulombFromS3(rightPhi, rightStrength, Ratio, Alpha, Beta, Energy, rightWidth, Delta)
                End If
                ' The friction term clamps normalForce at zero, so tension adds no frictional
                ' strength. It weights tan(leftPhi) and tan(rightPhi) by the same constant as the
                ' cohesion term. Example: normalForce −5 leaves only the cohesion part.
                result = BinaryResources.GetDouble(17) * (leftStrength + rightStrength) * Length + Math.Max(normalForce, 0.0R) * (BinaryResources.GetDouble(17) * Math.Tan(leftPhi) + BinaryResources.GetDouble(17) * Math.Tan(rightPhi))
            End If
            Return result
        End Function
    End Class

    '
    Partial Public Class SoilNail
        'Length of the anchor
        'Free length of the anchor
        '
        ' For corrosion
        '
        Public Fx As Double()
        Public AxialForce As Double()
        Public InfluenceMatrix As Double(,)
        Public Resistance2 As Double()
        Public Displacement As Double()
        Public BendingMoments As Double()
        Public AxialLoads As Double()
        Public Curvature As Double()
        Public Diameters As Double()
        Public DisplacedY As Double()
        Public Rotations As Double()
        Public ElementIndices As Int32()
        '
        Public CouplingMatrix As Double(,)
        Public ShearForceMatrix As Double(,)
        Public MassMatrix As Double(,)
        Public LoadVector As Double()
        Public NodeYs As Double()
        Public BondStress As Double(,)
        Public CapacityRows As Double(,)
        Public DampingMatrix As Double(,)
        Public AnchorForce As Double(,)
        Public CumulativeForce As Double(,)
        Public AxialMatrix As Double(,)
        Public BendingMatrix As Double(,)
        Public ConstraintMatrix As Double(,)
        Public BondCapacities As Double(,)
        Public Depth As Double()
        Public DisplacementY As Double()
        Public NailDepths As Double()
        Public MaxPeakValue As Double
        Public GlobalMaxPeakValue As Double
        Public StressCheck As Double()
        Public BendingStress As Double()
        Public ShearStress As Double()
        Public Resistance As Double()
        Public StressCheckMax As Double
        Public AreaFactor As Double
        Public MaxShearRatio As Double
        Public BendingStressMax As Double
        Public Pall As Double()
        Public Pult As Double()
        Public PallSTR As Double()
        Public PallGEO As Double()
        Public PultSTR As Double()
        Public AnchorCapacity As Double()
        Public BondStresses As Double()
        Public PultGEO As Double()
        Public ReactionForces As Double()
        Public Rmax As Double
        Public Rmin As Double
        Public ForceAtHead As Double
        Public ForceAtTail As Double
        Public AverageForce As Double
        Public GlobalMaxTensionRatio As Double
        Public AnchorCapacity2 As Double
        Public ActiveCount As Integer
        Public InactiveCount As Integer
        Public StageYs As Double()
        Public FS_GEO As Double()
        '
        '
        Public Mobilization As Double()
        Public FacingAnchors As Double()
        Public Capacities As Double()
        Public Buckling As Double()
        Public ConnectionLoads As Double()
        Public PlateLengths As Double()
        Public MaxConnectionLoad As Double
        Public MaxPullOutLoad As Double
        Public GlobalMaxConnectionLoad As Double
        Public GlobalMaxPullOutLoad As Double
        Public PlateUserStrength As Double
        Public Bending As Double()
        Public BendingResults As Double()
        Public DisplacementResults As Double()
        Public SoilLayer As PathDetection.PathShape

        ''' <summary>
        ''' Builds a nail from its head (xHead, zHead) and end (xEnd, zEnd) points. The four
        ''' coordinates are stored before CalcLtotal and SetAngle are called. The per-stage arrays
        ''' are sized before SetActiveFrom uses the same stageCount. patternType 0 selects one
        ''' spacing and design-load pair; every other value selects the other.
        ''' </summary>
        Sub New(ByRef stageCount As Integer, ByRef activeStage As Integer, ByRef xHead As Double, ByRef zHead As Double, ByRef xEnd As Double, ByRef zEnd As Double, ByRef index As Integer, ByRef patternType As Integer)
            Me.AnchorX = xHead
            Me.AnchorZ = zHead
            Me.EndX = xEnd
            Me.EndZ = zEnd
            Me.Ltotal = Me.CalcLtotal
            ' Rounds to three decimals, so 5.12345 becomes 5.123. Math.Round sends exact midpoints
            ' to the even digit.
            Me.Ltotal = Math.Round(Me.Ltotal, 3)
            Me.Lfree = 0.0R
            ' With Lfree zero, Lfix equals the rounded Ltotal.
            Me.Lfix = Me.Ltotal - Me.Lfree
            Me.SetAngle()
            Me.TiebackIndex = index
            Me.RedimInputParameters(stageCount)
            Me.nDIV = BinaryResources.GetDouble(85)
            Me.SetActiveFrom(activeStage, stageCount, True, False)
            If patternType = 0 Then
                Me.Spacing = BinaryResources.GetDouble(94)
                Me.DesignLoad = BinaryResources.GetDouble(17)
            Else
                Me.Spacing = BinaryResources.GetDouble(239)
                Me.DesignLoad = BinaryResources.GetDouble(1)
            End If
        End Sub
        '
        Public Sub New()
        End Sub
        '
        Public Overloads Function ToString(ByRef separator As String, ByRef libraryVersion As Double) As String
            ' VB string comparison treats Nothing as equal to an empty string, so a Nothing name
            ' also gets the default. Name is assigned on the object itself, so producing the text
            ' changes it.
            If Me.Name = "" Then
                Me.Name = TextDecoder.Decode("яясє", 57850)
            End If
            ' Values are joined by separator, and each group ends with the same decoded
            ' terminator. Numbers and Booleans are converted with the current culture, so a
            ' decimal comma can clash with a comma separator.
            Dim sk As String = Me.Name & TextDecoder.Decode("яясє", 57404)
            sk = sk & Me.TiebackIndex & separator
            sk = sk & Me.Ltotal & separator
            sk = sk & Me.Lfree & separator
            sk = sk & Me.Lfix & separator
            sk = sk & Me.Angle & separator
            sk = sk & Me.Spacing & separator
            sk = sk & Me.IsPermanent & separator
            sk = sk & Me.ExamineInternal & separator
            sk = sk & Me.IncludeShear & separator
            '
            sk = sk & Me.AnchorX & separator
            sk = sk & Me.AnchorZ & separator
            sk = sk & Me.StartX & separator
            sk = sk & Me.StartZ & separator
            sk = sk & Me.EndX & separator
            sk = sk & Me.EndZ & separator
            sk = sk & Me.nDIV & separator
            sk = sk & Me.DesignLoad & TextDecoder.Decode("яясє", 57404)
            '
            sk = sk & Me.UsePercentageLoss & TextDecoder.Decode("яясє", 57404)
            ' Optional groups appear only when libraryVersion reaches their threshold constant. A
            ' reader must apply the same thresholds in the same order: AnglePlate, the stage
            ' block, the plate group, then the plate-location group.
            If libraryVersion >= BinaryResources.GetDouble(3248) Then
                sk = sk & Me.AnglePlate & TextDecoder.Decode("яясє", 57404)
            End If
            Dim count As Int32
            ' The written count is the upper bound, not the length: three stages write 2, followed
            ' by three records. An IsActive of Nothing throws here.
            count = Me.IsActive.GetUpperBound(0)
            sk = sk & count & TextDecoder.Decode("яясє", 57404)
            ' RedimInputParameters runs with that upper bound before the per-stage arrays are
            ' read, so the loop reads them as that call leaves them.
            Me.RedimInputParameters(count)
            For index As Integer = 0 To count
                ' Each stage record holds six values: five followed by separator and the last by
                ' the terminator.
                sk = sk & Me.IsActive(index) & separator
                sk = sk & Me.UseCapacityLoss(index) & separator
                sk = sk & Me.CapLoss(index) & separator
                sk = sk & Me.Tcorroded(index) & separator
                sk = sk & Me.UseCustomCap(index) & separator
                sk = sk & Me.CustomCap(index) & TextDecoder.Decode("яясє", 57404)
            Next
            If libraryVersion >= BinaryResources.GetDouble(3240) Then
                sk = sk & Me.UsePlate & separator
                sk = sk & Me.PlateIndex & separator
                sk = sk & Me.PlatePositionOption & separator
                sk = sk & Me.PlateConnectOffset & separator
                sk = sk & Me.PlateUseUserStrength & separator
                sk = sk & Me.PlateUserStrength & TextDecoder.Decode("яясє", 57404)
            End If
            ' This group has its own threshold, checked separately from the plate group above, so
            ' either can appear without the other.
            If libraryVersion >= BinaryResources.GetDouble(3241) Then
                sk = sk & Me.PlateLocation.X & separator
                sk = sk & Me.PlateLocation.Y & separator
                sk = sk & Me.ConnectToFacing & separator
                sk = sk & Me.FacingIndex & TextDecoder.Decode("яясє", 57404)
            End If
            Return sk
        End Function

    End Class

End Module
