''' <summary>
''' Computes lateral earth-pressure quantities as static helpers on a nested class. Return_KP picks
''' a passive coefficient routine by method number, corrects some methods for an inclined wall and,
''' when asked, writes intermediate values to a FractionBuilder report. Return_WallFriction and
''' Return_ActiveWallFrictionDeltaRAD turn a wall's friction settings into the angle delta that
''' Return_KP also accepts. The Brinch Hansen functions give closed-form coefficients and wedge
''' forces. Passive3D_PartialWedgeTrapezoidal solves a one-layer passive wedge from vertical
''' stresses returned by SurfaceCalculations. No state is shared between methods; extra results
''' travel back through ByRef arguments.
''' </summary>
Module EarthPressureMath
    Public Class EarthPressureCoefficients

        Public Shared Function ComputePullout(ByRef frictionAngle As Double, ByRef width As Double, ByRef stage As StageListHelpers.StageSettings, ByRef frictionPercent As Double, ByRef inRadians As Boolean, ByRef surcharge As Double, ByRef cohesion As Double, ByRef method As Integer, Optional angle As Double = Math.PI / 2) As Double
            Dim phiRad As Double = frictionAngle
            If inRadians = False Then
                phiRad = GeometryHelpers.ToRadians(phiRad)
            End If
            ' frictionPercent is applied as a percentage-style fraction of the friction angle,
            ' divided by the same resource constant that Return_WallFriction uses for its
            ' percent-based delta.
            Dim mobilizedAngle As Double = (frictionAngle * frictionPercent) / BinaryResources.GetDouble(88)

            Dim radicand As Double
            Dim pulloutFactor As Double = BinaryResources.GetDouble(11) * Math.Sqrt(radicand)


        End Function

        ''' <summary>
        ''' Method numbers select 0 Coulomb, 1 Buttee table, 2 Caquot, 3 Lancellota, 4 and 5 the
        ''' Eurocode variants, 6 Coulomb_Kp_DAS and 7 Brinch Hansen. The report is dereferenced only
        ''' when writeReport is True, so it may be Nothing otherwise.
        ''' </summary>
        Public Shared Function Return_KP(ByRef phi As Double, ByRef method As Int32, ByRef subMethod As Int32, ByRef stage As StageListHelpers.StageSettings, ByRef beta As Double, ByRef wallAngle As Double, ByRef delta As Double, ByRef useAlternate As Boolean, ByRef extraValue1 As Double, ByRef extraValue2 As Double, ByRef writeReport As Boolean, ByRef report As FormulaFormatting.FractionBuilder) As Double
            Dim kp As Double
            ' Nothing assigned to a Double gives 0.0, so a method number outside 0 to 7 returns 0
            ' unless the phi/beta override at the end fires.
            kp = Nothing

            ' writeReport chooses between two parallel Select blocks; a new method must be added
            ' to both so it returns the same kp with or without a report.
            If writeReport = False Then
                Select Case method
                    Case 0
                        kp = EarthPressure.Coulomb_Kp(phi, beta, wallAngle, delta, BinaryResources.GetInt(0) <> 0, useAlternate, extraValue1, extraValue2)
                    Case 1
                        kp = EarthPressure.Kp_ButteeTable(beta, delta, phi, BinaryResources.GetInt(0) <> 0, useAlternate)
                        ' Methods 1, 2 and 3 are not given wallAngle, so their result is corrected
                        ' afterwards only when wallAngle, rounded to GetInt(15) places, differs
                        ' from GetDouble(12) rounded the same way; the rounding stops tiny
                        ' floating differences from triggering the correction.
                        If Math.Round(wallAngle, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                            Dim inclinedWall As New KpFactorModule.InclinedWallKpCalculator
                            kp = inclinedWall.Adjust_Kp_InclinedWall(kp, phi, wallAngle, BinaryResources.GetInt(0) <> 0)
                        End If
                    Case 2
                        kp = EarthPressure.Caquot_Kp(phi, delta, beta, BinaryResources.GetInt(0) <> 0, useAlternate)
                        If Math.Round(wallAngle, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                            Dim inclinedWall As New KpFactorModule.InclinedWallKpCalculator
                            kp = inclinedWall.Adjust_Kp_InclinedWall(kp, phi, wallAngle, BinaryResources.GetInt(0) <> 0)
                        End If
                    Case 4 'Eurocodice
                        kp = EarthPressure.EurocodePassiveCoefficient(phi, beta, wallAngle, delta, BinaryResources.GetInt(0) <> 0, useAlternate)
                    Case 5 'Eurocodice Orr
                        kp = EarthPressure.EurocodePassiveCoefficientAlternate(phi, beta, wallAngle, delta, BinaryResources.GetInt(0) <> 0, useAlternate)
                    Case 3 'Lancellota
                        kp = EarthPressure.Lancellota_Kp(phi, beta, delta, BinaryResources.GetInt(0) <> 0, useAlternate, extraValue1, extraValue2)
                        If Math.Round(wallAngle, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                            Dim inclinedWall As New KpFactorModule.InclinedWallKpCalculator
                            kp = inclinedWall.Adjust_Kp_InclinedWall(kp, phi, wallAngle, BinaryResources.GetInt(0) <> 0)
                        End If
                    Case 6 '2D Coulomb
                        kp = EarthPressure.Coulomb_Kp_DAS(phi, beta, wallAngle, delta, BinaryResources.GetInt(0) <> 0, useAlternate, extraValue1, extraValue2)
                    Case 7 'Brinch Hansen
                        ' Brinch Hansen ignores beta and wallAngle and receives no inclined-wall
                        ' correction.
                        kp = Kp_BrinchHansen(phi, delta, BinaryResources.GetInt(0) <> 0)
                End Select
            Else
                Select Case method
                    Case 0
                        kp = EarthPressure.Coulomb_Kp(phi, beta, wallAngle, delta, BinaryResources.GetInt(0) <> 0, useAlternate, extraValue1, extraValue2)
                    Case 1
                        kp = EarthPressure.Kp_ButteeTable(beta, delta, phi, BinaryResources.GetInt(0) <> 0, useAlternate)
                        ' Case 1 reports the table value and, for an inclined wall, a second line
                        ' with the corrected value; both are rounded to GetInt(2) places for
                        ' display only, while kp itself stays unrounded.
                        report.Add_SimpleEqual(TextDecoder.Decode("", 60788), TextDecoder.Decode("", 62568), Math.Round(kp, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59711))
                        If Math.Round(wallAngle, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                            Dim inclinedWall As New KpFactorModule.InclinedWallKpCalculator
                            kp = inclinedWall.Adjust_Kp_InclinedWall(kp, phi, wallAngle, BinaryResources.GetInt(0) <> 0)

                            report.Add_SimpleEqual(TextDecoder.Decode("", 60788), TextDecoder.Decode("", 62568), Math.Round(kp, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63699))
                        End If
                    Case 2
                        kp = EarthPressure.Caquot_Kp(phi, delta, beta, BinaryResources.GetInt(0) <> 0, useAlternate)
                        If Math.Round(wallAngle, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                            Dim inclinedWall As New KpFactorModule.InclinedWallKpCalculator
                            kp = inclinedWall.Adjust_Kp_InclinedWall(kp, phi, wallAngle, BinaryResources.GetInt(0) <> 0)
                        End If
                    Case 3
                        kp = EarthPressure.Lancellota_Kp(phi, beta, delta, BinaryResources.GetInt(0) <> 0, useAlternate, extraValue1, extraValue2)
                        If Math.Round(wallAngle, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                            Dim inclinedWall As New KpFactorModule.InclinedWallKpCalculator
                            kp = inclinedWall.Adjust_Kp_InclinedWall(kp, phi, wallAngle, BinaryResources.GetInt(0) <> 0)
                            ' Lancellota reports only after the inclined-wall correction, so an
                            ' unadjusted wall produces no report line for this method.
                            report.Add_SimpleEqual(TextDecoder.Decode("", 60788), TextDecoder.Decode("", 62568), Math.Round(kp, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58892))
                        End If
                    Case 4 'Eurocodice
                        ' The Eurocode methods pass the report to routines that write their own
                        ' steps; cases 0, 2, 6 and 7 write nothing in this branch.
                        kp = EarthPressure.EurocodePassiveCoefficientWithReport(phi, beta, wallAngle, delta, BinaryResources.GetInt(0) <> 0, useAlternate, report)
                    Case 5 'Eurocodice Orr
                        kp = EarthPressure.ComputeEc7KpOrr(phi, beta, wallAngle, delta, BinaryResources.GetInt(0) <> 0, useAlternate, report)
                    Case 6 '2D Coulomb
                        kp = EarthPressure.Coulomb_Kp_DAS(phi, beta, wallAngle, delta, BinaryResources.GetInt(0) <> 0, useAlternate, extraValue1, extraValue2)
                    Case 7
                        kp = Kp_BrinchHansen(phi, delta, BinaryResources.GetInt(0) <> 0)
                End Select
            End If

            ' Runs after every method: when phi and beta both equal the GetDouble(8) constant, kp
            ' is replaced by TriangleAreaRatioWithBhorizontal. Because this comes after the report
            ' lines, a report can show a value different from the one returned.
            If (phi = BinaryResources.GetDouble(8)) And If(beta = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then kp = GeometryHelpers.TriangleAreaRatioWithBhorizontal(BinaryResources.GetDouble(231), beta)

            Return kp

        End Function

        ''' <summary>
        ''' Instance method, unlike its neighbours. Returns delta and, only when friction is used,
        ''' writes sin(angle - delta) back through sinValue; with useFriction False sinValue is left
        ''' untouched. Active walls defer to Return_ActiveWallFrictionDeltaRAD.
        ''' </summary>
        Public Function Return_WallFriction(ByRef phi As Double, ByRef wall As WallAnalysis.RetainingWall, ByRef angle As Double, ByRef sinValue As Double, ByRef useFriction As Boolean, ByRef isActive As Boolean) As Double

            Dim delta As Double

            If useFriction = True Then
                If isActive = True Then
                    delta = Return_ActiveWallFrictionDeltaRAD(wall, phi)
                Else
                    ' Type 0 fixes delta to a constant; type 1 takes DFRP as a percentage of phi,
                    ' so delta follows phi's units; type 2 scales the fixed angle DFR by
                    ' GetDouble(10)/GetDouble(90). Any other type leaves delta at the Double
                    ' default of 0.
                    Select Case wall.DFrictionType
                        Case 0
                            delta = BinaryResources.GetDouble(8)
                        Case 1
                            delta = (wall.DFRP * phi) / (BinaryResources.GetDouble(88))
                        Case 2
                            delta = ((wall.DFR * BinaryResources.GetDouble(10)) / BinaryResources.GetDouble(90))
                    End Select
                End If
                ' The sine uses the delta chosen above, so it reflects the active or passive rule
                ' that applied.
                sinValue = Math.Sin(angle - delta)
            Else
                delta = BinaryResources.GetDouble(8)
            End If

            Return delta
        End Function

        ''' <summary>
        ''' The separate active fields DFR_AP and DFR_A are read only when
        ''' OptUseDifferentActiveDelta is set; otherwise the passive rule on DFRP and DFR is
        ''' repeated, so active and passive delta coincide. Unknown DFrictionType values give 0.
        ''' </summary>
        Public Function Return_ActiveWallFrictionDeltaRAD(ByRef wall As WallAnalysis.RetainingWall, ByRef phi As Double) As Double
            Dim delta As Double
            If wall.OptUseDifferentActiveDelta = True Then
                Select Case wall.DFrictionType
                    Case 0
                        delta = BinaryResources.GetDouble(8)
                    Case 1
                        delta = (wall.DFR_AP * phi) / (BinaryResources.GetDouble(88))
                    Case 2
                        delta = ((wall.DFR_A * BinaryResources.GetDouble(10)) / BinaryResources.GetDouble(90))
                End Select
                Return delta
            End If
            Select Case wall.DFrictionType
                Case 0
                    delta = BinaryResources.GetDouble(8)
                Case 1
                    delta = (wall.DFRP * phi) / (BinaryResources.GetDouble(88))
                Case 2
                    delta = ((wall.DFR * BinaryResources.GetDouble(10)) / BinaryResources.GetDouble(90))
            End Select
            Return delta
        End Function

#Region "BrinchHansen _Formule Uniche Brinch Hansen"

        ''' <summary>
        ''' Kp = exp((c12 + φ)·tanφ)·cosδ·tan(c231 + c17·φ), with the c values read from
        ''' BinaryResources; both angles are converted to radians when inRadians is False.
        ''' </summary>
        Public Shared Function Kp_BrinchHansen(ByRef phi As Double, ByRef delta As Double, ByRef inRadians As Boolean) As Double
            Dim phiRad As Double = phi
            Dim deltaRad As Double = delta
            If Not inRadians Then
                phiRad = GeometryHelpers.ToRadians(phi)
                deltaRad = GeometryHelpers.ToRadians(delta)
            End If
            Return Math.Exp((BinaryResources.GetDouble(12) + phiRad) * Math.Tan(phiRad)) * Math.Cos(deltaRad) * Math.Tan(BinaryResources.GetDouble(231) + BinaryResources.GetDouble(17) * phiRad)
        End Function
        ''' <summary>
        ''' Mirror of Kp_BrinchHansen with the sign of φ flipped in both the exponent and the
        ''' tangent argument.
        ''' </summary>
        Public Shared Function Ka_BrinchHansen(ByRef phi As Double, ByRef delta As Double, ByRef inRadians As Boolean) As Double
            Dim phiRad As Double = phi
            Dim deltaRad As Double = delta
            If Not inRadians Then
                phiRad = GeometryHelpers.ToRadians(phi)
                deltaRad = GeometryHelpers.ToRadians(delta)
            End If
            Return Math.Exp((BinaryResources.GetDouble(12) - phiRad) * Math.Tan(phiRad)) * Math.Cos(deltaRad) * Math.Tan(BinaryResources.GetDouble(231) - BinaryResources.GetDouble(17) * phiRad)
        End Function

        ''' <summary>
        ''' Repeats the Kp_BrinchHansen expression inline instead of calling it, subtracts
        ''' GetDouble(9) and multiplies by cot φ; a change to the Kp formula has to be copied here
        ''' to keep the two in step.
        ''' </summary>
        Public Shared Function Kpc_BrinchHansen(ByRef phi As Double, ByRef delta As Double, ByRef inRadians As Boolean) As Double
            Dim phiRad As Double = phi
            Dim deltaRad As Double = delta
            If Not inRadians Then
                phiRad = GeometryHelpers.ToRadians(phi)
                deltaRad = GeometryHelpers.ToRadians(delta)
            End If
            Return (Math.Exp((BinaryResources.GetDouble(12) + phiRad) * Math.Tan(phiRad)) * Math.Cos(deltaRad) * Math.Tan(BinaryResources.GetDouble(231) + BinaryResources.GetDouble(17) * phiRad) - BinaryResources.GetDouble(9)) * GeometryHelpers.cot(phiRad)
        End Function

        ''' <summary>
        ''' phi goes straight into Math.Sin and Math.Tan with no conversion, so it must already be
        ''' in radians. The result adds an earth term and a cohesion term, each enlarged by a
        ''' depth/width factor; a width of 0 gives an infinite or NaN result, because Double
        ''' division does not throw.
        ''' </summary>
        Public Shared Function Passive3D_BrinchHansenWedgeForce(ByRef earthForce As Double, ByRef phi As Double, ByRef depth As Double, ByRef width As Double, ByRef cohesionForce As Double) As Double
            Dim k0 As Double = (BinaryResources.GetDouble(9) - Math.Sin(phi))
            Return (earthForce * Math.Tan(BinaryResources.GetDouble(231) + CDbl(GeometryHelpers.ConfigTextTwo) / BinaryResources.GetDouble(11))) * (BinaryResources.GetDouble(9) + (depth / width) * k0 * Math.Sin(phi) / Math.Sin(BinaryResources.GetDouble(231) + BinaryResources.GetDouble(17) * phi)) + BinaryResources.GetDouble(11) * cohesionForce * Math.Tan(BinaryResources.GetDouble(231) + CDbl(GeometryHelpers.ConfigTextTwo) / BinaryResources.GetDouble(11)) * (BinaryResources.GetDouble(9) + ((depth / width) * BinaryResources.GetDouble(11) * Math.Sin(BinaryResources.GetDouble(231) + BinaryResources.GetDouble(17) * phi)))
        End Function

        ''' <summary>
        ''' Same depth/width enlargement as Passive3D_BrinchHansenWedgeForce, but the passive
        ''' factor, cohesion factor and k0 come from the caller instead of being computed; phi must
        ''' be in radians.
        ''' </summary>
        Public Shared Function Passive3D_BrinchHansenSimpleWedge(ByRef passiveForce As Double, ByRef cohesionForce As Double, ByRef passiveFactor As Double, ByRef phi As Double, ByRef cohesionFactor As Double, ByRef depth As Double, ByRef width As Double, ByRef k0 As Double) As Double
            Return (passiveFactor * passiveForce * (BinaryResources.GetDouble(9) + ((depth / width) * k0 * Math.Sin(phi) / Math.Sin(BinaryResources.GetDouble(231) + BinaryResources.GetDouble(17) * phi))) + (cohesionFactor * cohesionForce * (BinaryResources.GetDouble(9) + ((depth / width) * k0 * BinaryResources.GetDouble(11) * Math.Sin(BinaryResources.GetDouble(231) + BinaryResources.GetDouble(17) * phi)))))
        End Function

        ''' <summary>
        ''' Nc = cot φ·(exp(c10·tanφ)·tan(c231 + c17·φ)^c11 − c9). The result is (cohesion +
        ''' unitWeight·depth·tanφ)·Nc·shapeFactor, with phi in radians.
        ''' </summary>
        Public Shared Function BearingCapacityFailureAtDepth(ByRef unitWeight As Double, ByRef phi As Double, ByRef depth As Double, ByRef cohesion As Double) As Double
            Dim shapeFactor As Double = (BinaryResources.GetDouble(1699) + BinaryResources.GetDouble(1700) * Math.Pow(Math.Tan(phi), BinaryResources.GetDouble(15)))
            Dim overburden As Double = unitWeight * depth
            Dim nc As Double = GeometryHelpers.cot(phi) * (Math.Exp(BinaryResources.GetDouble(10) * Math.Tan(phi)) * Math.Pow(Math.Tan(BinaryResources.GetDouble(231) + BinaryResources.GetDouble(17) * phi), BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(9))
            Return (cohesion + overburden * Math.Tan(phi)) * nc * shapeFactor
        End Function


        ''' <summary>
        ''' Computes a passive wedge reaction for one soil layer. Vertical stresses come from a
        ''' one-layer Boring evaluated at the wall base and at the wedge base. The wedge force
        ''' follows from force equilibrium on a planar slip surface, and a side term proportional to
        ''' lateralCoefficient is added. pPA is ByVal, so trimming it to the ground line stays
        ''' local; wedgeHeight and wedgeBottom are outputs.
        ''' </summary>
        Public Shared Function Passive3D_PartialWedgeTrapezoidal(ByRef lateralCoefficient As Double, ByRef layerIndex As Int32, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef slopeAngle As Double, ByVal pPA As Double, ByRef spacing As Double, ByRef bottomElevation As Double, ByRef topElevation As Double, ByRef waterElevation As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef waterUnitWeight As Double, ByRef wallFrictionPercent As Double, ByRef wedgeHeight As Double, ByRef wedgeBottom As Double) As Double

            ' The boring's first layer is reused for every stress call and its EL is moved between
            ' calls, so each SVE_BASE_BORING result depends on the EL set immediately before it.
            Dim boring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            boring.Layers(BinaryResources.GetInt(0)).EL = topElevation : boring.Layers(BinaryResources.GetInt(0)).SoilTypeIndex = layerIndex
            boring.Layers(BinaryResources.GetInt(0)).OCR = BinaryResources.GetDouble(9) : boring.Layers(BinaryResources.GetInt(0)).Ko = BinaryResources.GetDouble(9) - Math.Sin(GeometryHelpers.ToRadians(soils(layerIndex).FrictionAngle))
            ' baseLevel treats bottomElevation as a depth below topElevation: a top of 10 with
            ' bottomElevation 4 gives a base at 6.
            Dim phi As Double = GeometryHelpers.ToRadians(soils(layerIndex).FrictionAngle) : Dim baseLevel As Double = topElevation - bottomElevation
            Dim failureAngle As Double = (BinaryResources.GetDouble(12) - (BinaryResources.GetDouble(17) * phi))
            'modifica ottobre 2023
            Dim topWaterPressure As Double = waterUnitWeight * Math.Max((waterElevation - (topElevation - bottomElevation)), BinaryResources.GetDouble(8))
            Dim wedgeSlope As Double = Math.Tan(BinaryResources.GetDouble(231) - BinaryResources.GetDouble(17) * GeometryHelpers.ToRadians(soils(layerIndex).FrictionAngle))
            Dim stressAtBase As Double = SurfaceCalculations.SVE_BASE_BORING(topElevation, waterElevation, topWaterPressure, boring, BinaryResources.GetInt(0) <> 0, soils, projectInfo, waterUnitWeight)
            ' The wedge base rises from baseLevel along wedgeSlope over the horizontal run pPA,
            ' while the ground rises from topElevation along slopeAngle over the same run.
            Dim wedgeBottomElevation As Double = (baseLevel + (pPA * wedgeSlope))
            Dim groundElevation As Double = (topElevation + pPA * System.Math.Tan(slopeAngle))
            Dim intersectX As Double
            Dim intersectY As Double
            ' If the wedge line would end above the ground, the two lines are intersected from x =
            ' GetDouble(8) and pPA is shortened to the intersection so the wedge closes at the
            ' surface. When no intersection is reported, the Min below still caps the wedge base
            ' at ground level.
            If wedgeBottomElevation > groundElevation Then
                If GeometryHelpers.LinesInfiniteIntersect(BinaryResources.GetDouble(8), baseLevel, wedgeSlope, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), topElevation, Math.Tan(slopeAngle), intersectX, intersectY) Then
                    pPA = intersectX
                    groundElevation = intersectY
                    wedgeBottomElevation = intersectY
                End If
            End If
            wedgeBottomElevation = Math.Min(wedgeBottomElevation, groundElevation)
            Dim wedgeWaterPressure As Double = waterUnitWeight * Math.Max((waterElevation - wedgeBottomElevation), BinaryResources.GetDouble(8))
            ' Moving the layer top to the ground elevation makes the next stress call measure
            ' overburden below the sloped surface instead of below the wall top.
            boring.Layers(BinaryResources.GetInt(0)).EL = groundElevation
            Dim Tadherenza As Double = SurfaceCalculations.SVE_BASE_BORING(wedgeBottomElevation, waterElevation, wedgeWaterPressure, boring, BinaryResources.GetInt(0) <> 0, soils, projectInfo, waterUnitWeight)
            ' Trapezoidal combination of the wall-base and wedge-base stresses over the run pPA,
            ' scaled by spacing.
            Dim averageForce As Double = ((stressAtBase + Tadherenza) * pPA) / BinaryResources.GetDouble(11) * spacing
            Dim delta As Double = (phi * wallFrictionPercent / BinaryResources.GetDouble(88))
            Dim theta As Double = (BinaryResources.GetDouble(231) - (phi / BinaryResources.GetDouble(11)))
            ' Slip-plane length for the horizontal run at angle theta: a pPA of 3 with cos theta
            ' 0.5 gives 6.
            Dim slipLength As Double = pPA / Math.Cos(theta)
            Dim tanPhi As Double = Math.Tan(phi)
            Dim cohesion As Double = (soils(layerIndex).Cohesion * projectInfo.Offset)
            ' Force balance on the slip plane: cohesion along slipLength plus frictional
            ' resistance of the weight, minus its driving component, divided by a term that
            ' depends on wall friction. A denominator of 0 gives an infinite reaction.
            Dim numerator As Double = slipLength * cohesion * spacing + averageForce * Math.Cos(theta) * tanPhi - averageForce * Math.Sin(theta)
            Dim denominator As Double = Math.Sin(theta - delta) - Math.Cos(delta) * Math.Cos(theta) * tanPhi
            Dim reaction As Double = (numerator / denominator)
            Dim wallStressArea As Double = Nothing
            Dim wedgeStressArea As Double = Nothing

            ' Area of the vertical-stress diagram along the wall. When the water table lies
            ' between top and base, the diagram is split at the water level into two pieces joined
            ' at the stress there; for example, top 10, water 7 and base 4 give 3 units above
            ' water and 3 below.
            If topElevation > waterElevation Then
                boring.Layers(BinaryResources.GetInt(0)).EL = topElevation
                If waterElevation > baseLevel Then
                    'Ottobre 2023
                    Dim sGCSTF As Double = SurfaceCalculations.SVE_BASE_BORING(waterElevation, waterElevation, wedgeWaterPressure, boring, BinaryResources.GetInt(0) <> 0, soils, projectInfo, waterUnitWeight)
                    wallStressArea = BinaryResources.GetDouble(17) * (topElevation - waterElevation) * (sGCSTF) + BinaryResources.GetDouble(17) * (sGCSTF + stressAtBase) * (waterElevation - baseLevel)
                Else
                    wallStressArea = BinaryResources.GetDouble(17) * (topElevation - baseLevel) * stressAtBase
                End If
            Else
                wallStressArea = BinaryResources.GetDouble(17) * (topElevation - baseLevel) * stressAtBase
            End If

            ' Same split for the wedge face, between groundElevation and wedgeBottomElevation. EL
            ' is reset to groundElevation first so the water-level stress belongs to the wedge
            ' side.
            If groundElevation > waterElevation Then
                boring.Layers(BinaryResources.GetInt(0)).EL = groundElevation
                If waterElevation > wedgeBottomElevation Then
                    Dim pGCSTF As Double = SurfaceCalculations.SVE_BASE_BORING(waterElevation, waterElevation, wedgeWaterPressure, boring, BinaryResources.GetInt(0) <> 0, soils, projectInfo, waterUnitWeight)
                    wedgeStressArea = BinaryResources.GetDouble(17) * (groundElevation - waterElevation) * (pGCSTF) + BinaryResources.GetDouble(17) * (pGCSTF + Tadherenza) * (waterElevation - wedgeBottomElevation)
                Else
                    wedgeStressArea = BinaryResources.GetDouble(17) * (groundElevation - wedgeBottomElevation) * Tadherenza

                End If
            Else
                wedgeStressArea = BinaryResources.GetDouble(17) * (groundElevation - wedgeBottomElevation) * Tadherenza
            End If

            ' Only the horizontal component of the inclined reaction is kept; the side friction
            ' term is multiplied by GetDouble(11) before it is added.
            Dim horizontalReaction As Double = (reaction * Math.Cos(delta))
            Dim frictionForce As Double = BinaryResources.GetDouble(17) * (wedgeStressArea + wallStressArea) * lateralCoefficient * System.Math.Tan(phi) * pPA * System.Math.Cos(failureAngle)
            ' Outputs are written last, after pPA may have been shortened; wedgeHeight is bounded
            ' below by GetDouble(8).
            wedgeBottom = wedgeBottomElevation
            wedgeHeight = Math.Max(groundElevation - wedgeBottomElevation, BinaryResources.GetDouble(8))
            Return horizontalReaction + frictionForce * BinaryResources.GetDouble(11)

        End Function

        Public Shared Function CriticalPult(ByRef point As MOD_HelicalPileResults.StressPoint, ByRef index As Int32)

        End Function

#End Region

    End Class
End Module
