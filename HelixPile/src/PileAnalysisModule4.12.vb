' Computes per-stage values for a helical pile design: an envelope of trapezoidal axial loads
' added to required axial bounds, the pile's unbraced length above the ground surface, and the
' installation torque. settings.TorqueMethod chooses how torque is found. Two of its branches
' divide a geotechnical capacity by a torque factor, taking that capacity from stored results or,
' for a grouted shaft, from CapacityForTorqueInstallation. The third branch builds torque from
' shaft, tip and helix resistances. Both overloads of Return_ShaftForTorqueGEO integrate the shaft
' stress profile held in the StressPoint arrays, and the results object is read for plate
' capacities and written with torque flags and unbraced lengths.
Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Adds the largest and smallest trapezoidal axial load to requiredMax and requiredMin,
        ''' which are passed ByRef so the caller's totals change; with no load calculator both are
        ''' left untouched. Both running extremes start from the same constant, so it acts as a
        ''' floor for the maximum and a ceiling for the minimum.
        ''' </summary>
        Public Sub AddTrapezoidalAxialLoadsToRequiredAxial(ByRef stageIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef loadCalculator As SummaryTableBuilder.LoadCalculator, ByRef requiredMax As Double, ByRef requiredMin As Double)
            Dim maxLoad As Double = BinaryResources.GetDouble(8)
            Dim minLoad As Double = BinaryResources.GetDouble(8)
            If loadCalculator IsNot Nothing Then
                ' A stageIndex below the constant threshold means every stage from the first
                ' through GetNumberOfStages is scanned and the overall envelope kept; otherwise
                ' only the given stage is evaluated.
                If stageIndex < BinaryResources.GetInt(1) Then
                    For stage = BinaryResources.GetInt(1) To section.GetNumberOfStages Step BinaryResources.GetInt(0)
                        ' A fresh code set per stage receives that stage's temporary user code, so
                        ' no factors from a previous stage carry over.
                        Dim codeSet As New SoilCodeDefaults.SoilCodeSet
                        section.Return_TempUserCode(stage, codeSet)
                        ' The two calls differ only in the Boolean flag; one feeds the maximum and
                        ' the other the minimum, each taken with the same load case of the stage's
                        ' code set.
                        maxLoad = Math.Max(loadCalculator.ReturnTrapezoidalLoadAxial(stage, CBool(BinaryResources.GetInt(1)), codeSet.Cases(BinaryResources.GetInt(1))), maxLoad)
                        minLoad = Math.Min(loadCalculator.ReturnTrapezoidalLoadAxial(stage, CBool(BinaryResources.GetInt(0)), codeSet.Cases(BinaryResources.GetInt(1))), minLoad)
                    Next
                Else
                    Dim codeSet As New SoilCodeDefaults.SoilCodeSet
                    section.Return_TempUserCode(stageIndex, codeSet)
                    maxLoad = Math.Max(loadCalculator.ReturnTrapezoidalLoadAxial(stageIndex, CBool(BinaryResources.GetInt(1)), codeSet.Cases(BinaryResources.GetInt(1))), maxLoad)
                    minLoad = Math.Min(loadCalculator.ReturnTrapezoidalLoadAxial(stageIndex, CBool(BinaryResources.GetInt(0)), codeSet.Cases(BinaryResources.GetInt(1))), minLoad)
                End If
                ' Adds rather than assigns, so repeated calls accumulate loads from several
                ' calculators into the same totals.
                requiredMax = requiredMax + maxLoad
                requiredMin = requiredMin + minLoad
            End If
        End Sub

        ''' <summary>
        ''' Fills analysis.Lunbraced for each stage from the first through lastStage; each stage is
        ''' computed independently by DetermineIntersectionpointOfPileWithSurface.
        ''' </summary>
        Public Sub CalculateUnbracedLengths(ByRef section As SummaryTableBuilder.DesignSection, ByRef lastStage As Integer, ByRef pile As MOD_Helical.Helical_Pile, ByRef analysis As MOD_HelicalPileResults.HelicalPileResults)
            For stage = BinaryResources.GetInt(1) To lastStage Step BinaryResources.GetInt(0)
                DetermineIntersectionpointOfPileWithSurface(section, stage, pile, analysis)
            Next
        End Sub

        ''' <summary>
        ''' Returns installation torque for one stage; a TorqueMethod value other than the three
        ''' handled cases leaves torque at zero.
        ''' </summary>
        Public Function CalculateTorqueInstallation(ByRef stageIndex As Integer, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef section As SummaryTableBuilder.DesignSection, ByRef points As MOD_HelicalPileResults.StressPoint, ByRef pile As MOD_Helical.Helical_Pile, ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef analysis As MOD_HelicalPileResults.HelicalPileResults) As Double
            Dim torque As Double
            Select Case settings.TorqueMethod
                Case 0
                    Dim capacity As Double
                    ' A grouted shaft recomputes capacity from plate, shaft and tip components;
                    ' otherwise the stored geotechnical results are used directly.
                    If pile.ShaftIsGrouted Then
                        capacity = CapacityForTorqueInstallation(stageIndex, anchor, section, points, analysis, pile, settings.TorqueMethodKt_CapacityMode)
                    Else
                        ' One mode takes the stored ultimate pull capacity, the other the larger
                        ' of the cylinder and individual-plate capacities; a mode matching neither
                        ' leaves capacity, and hence torque, at zero.
                        Select Case settings.TorqueMethodKt_CapacityMode
                            Case 0
                                capacity = analysis.PultGEO(stageIndex)
                            Case BinaryResources.GetInt(0)
                                capacity = Math.Max(analysis.FXcylinderGEO_ULT(stageIndex), analysis.FXindividualPlate_ULT(stageIndex))
                        End Select
                    End If
                    Dim torqueFactor As Double
                    ' The factor comes from the selected profile table, looked up by the anchor's
                    ' shaft diameter; torque is capacity divided by it, so a capacity of 100 with
                    ' a factor of 10 gives a torque of 10.
                    torqueFactor = CodeTables.TorqueFactorProfiles(settings.TorqueFactorProfile).ReturnTorqueInstallationFactor(anchor.Dp)
                    torque = capacity / torqueFactor
                Case 1
                    ' This method computes torque directly from resisting forces instead of
                    ' dividing a capacity by a factor.
                    torque = InstallationTorqueWithFrictionMethod(stageIndex, section, points, anchor, analysis)
                Case 2
                    Dim capacity As Double
                    If pile.ShaftIsGrouted Then
                        capacity = CapacityForTorqueInstallation(stageIndex, anchor, section, points, analysis, pile, settings.TorqueMethodKt_CapacityMode)
                    Else
                        Select Case settings.TorqueMethodKt_CapacityMode
                            Case 0
                                capacity = analysis.PultGEO(stageIndex)
                            Case BinaryResources.GetInt(0)
                                capacity = Math.Max(analysis.FXcylinderGEO_ULT(stageIndex), analysis.FXindividualPlate_ULT(stageIndex))
                        End Select
                    End If
                    Dim torqueFactor As Double
                    ' Capacity is selected exactly as in the first method; only the factor
                    ' differs, coming from a closed-form function of diameter and the project's
                    ' units.
                    torqueFactor = TorqueFactorPerko2024(anchor.Dp, section.ProjectInfo)
                    torque = capacity / torqueFactor
            End Select
            Return torque
        End Function

        ''' <summary>
        ''' Sets TorqueIsCalculated and clears Ztorque and Zdepth on the results before computing,
        ''' so callers reading those fields see this call's state. Builds two capacity estimates and
        ''' returns their minimum, or their maximum when capacityMode equals the selecting constant.
        ''' </summary>
        Public Function CapacityForTorqueInstallation(ByRef stageIndex As Integer, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef section As SummaryTableBuilder.DesignSection, ByRef points As MOD_HelicalPileResults.StressPoint, ByRef analysis As MOD_HelicalPileResults.HelicalPileResults, ByRef pile As MOD_Helical.Helical_Pile, ByVal capacityMode As Integer)
            analysis.TorqueIsCalculated = CBool(BinaryResources.GetInt(1))
            analysis.Ztorque = Nothing
            analysis.Zdepth = Nothing
            Dim capacityToDepth As Double
            Dim fullCapacity, shaftToDepth As Double
            ' Whole-shaft friction with no depth limit, used for the full-capacity estimate.
            Dim shaftCapacity As Double = Return_ShaftForTorqueGEO(anchor, section, points)
            Dim helixSum As Double
            ' Sums the ultimate geotechnical capacity of every plate in the array for this stage.
            For helix = BinaryResources.GetInt(1) To analysis.MyPlates.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                helixSum = helixSum + analysis.MyPlates(helix).CAPGEOULT(stageIndex)
            Next
            fullCapacity = helixSum + shaftCapacity + analysis.MyTipPlate.CAPGEOULT(stageIndex)
            ' Measures from the starting stress point to the plate at the array's upper bound,
            ' which limits the shaft friction counted in the depth-limited estimate.
            Dim depthToPlate As Double = StressPointDistanceToHelicalPlate(BinaryResources.GetInt(1), analysis.MyPlates(analysis.MyPlates.GetUpperBound(BinaryResources.GetInt(1))), points)
            shaftToDepth = Return_ShaftForTorqueGEO(anchor, section, points, depthToPlate, pile)
            ' The depth-limited estimate replaces the plate sum with the cylinder capacity plus a
            ' single plate, adding shaft friction only down to depthToPlate.
            capacityToDepth = analysis.FXcylinderGEO_ULT(stageIndex) + analysis.MyPlates(BinaryResources.GetInt(1)).CAPGEOULT(stageIndex) + shaftToDepth + analysis.MyTipPlate.CAPGEOULT(stageIndex)

            ' For example, capacityToDepth 120 and fullCapacity 150 return 120 by default and 150
            ' when the mode selects the maximum.
            Dim capacity As Double = Math.Min(capacityToDepth, fullCapacity)
            If capacityMode = BinaryResources.GetInt(0) Then
                capacity = Math.Max(capacityToDepth, fullCapacity)
            End If
            Return capacity
        End Function

        ''' <summary>
        ''' Returns a torque factor of the form a*(b/d)+c for diameter d, so doubling d halves the
        ''' diameter-dependent term. A zero converted diameter makes the division yield infinity in
        ''' Double arithmetic rather than raise an error.
        ''' </summary>
        Public Function TorqueFactorPerko2024(ByRef diameter As Double, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim convertedDiameter As Double = diameter
            Dim factor As Double
            ' For unit systems above the threshold, the diameter is first scaled by the project
            ' Span and a further constant, so the formula receives the diameter in one consistent
            ' unit.
            If info.UnitSystem > BinaryResources.GetInt(0) Then
                convertedDiameter = convertedDiameter * info.Span
                convertedDiameter = convertedDiameter * BinaryResources.GetDouble(2736)
            End If
            factor = BinaryResources.GetDouble(725) * (BinaryResources.GetDouble(306) / convertedDiameter) + BinaryResources.GetDouble(383)

            TorqueFactorPerko2024 = factor
        End Function

        ''' <summary>
        ''' Integrates shaft friction over every pair of consecutive stress points by the trapezoid
        ''' rule. Each step multiplies the distance between the two nodes by the sum of their stress
        ''' values, scaled by constants and the shaft diameter.
        ''' </summary>
        Public Function Return_ShaftForTorqueGEO(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef section As SummaryTableBuilder.DesignSection, ByRef points As MOD_HelicalPileResults.StressPoint) As Double 'THIS WILL INCLUDE ONLY THE SHAFT SECTION LENGTHS (NOT INCLUDING THE END PLATES)
            Dim diameter As Double = anchor.Dp * section.ProjectInfo.Span 'IMPERIAL OR SI UNITS

            Dim segment, total As Double
            ' The loop start and the node offset use the same constant, so each pass pairs a node
            ' with its predecessor and the first node serves only as a predecessor.
            For node = BinaryResources.GetInt(0) To points.X.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                segment = StressPointDistanceFromNodes(node - BinaryResources.GetInt(0), node, points) * (points.tf_shaftForTorque(node) + points.tf_shaftForTorque(node - BinaryResources.GetInt(0))) * BinaryResources.GetDouble(17) * BinaryResources.GetDouble(10) * diameter
                total += segment
            Next
            Return total
        End Function

        ''' <summary>
        ''' Uses the same trapezoid integration as the other overload, but stops at the first node
        ''' whose distance from the starting stress point exceeds depth, so only shaft above that
        ''' depth contributes.
        ''' </summary>
        Public Function Return_ShaftForTorqueGEO(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef section As SummaryTableBuilder.DesignSection, ByRef points As MOD_HelicalPileResults.StressPoint, ByRef depth As Double, ByRef pile As MOD_Helical.Helical_Pile) As Double
            Dim result As Double
            Dim diameter As Double = anchor.Dp * section.ProjectInfo.Span
            ' groutLimited is switched only when the shaft is grouted and its grout length is
            ' limited; either path still stops at depth.
            Dim groutLimited As Boolean = CBool(BinaryResources.GetInt(0))
            If pile.ShaftIsGrouted Then
                If pile.ShaftGroutLimitLength Then
                    groutLimited = CBool(BinaryResources.GetInt(1))
                End If
            End If
            Dim segment, total As Double, node, lastNode, previousNode As Integer
            If groutLimited Then
                lastNode = points.X.GetUpperBound(BinaryResources.GetInt(1))
                For node = BinaryResources.GetInt(0) To lastNode Step BinaryResources.GetInt(0)
                    ' Exit For keeps the segments already added, so a depth shallower than the
                    ' second node returns only what was summed before, possibly zero.
                    If StressPointDistanceFromNodes(BinaryResources.GetInt(1), node, points) > depth Then Exit For
                    segment = StressPointDistanceFromNodes(node - BinaryResources.GetInt(0), node, points) * (points.tf_shaftForTorque(node) + points.tf_shaftForTorque(node - BinaryResources.GetInt(0))) * BinaryResources.GetDouble(17) 'AREA OF TRAPEZOID ASSUMING UNIT WIDTH USE STRESS ON BOTH SIDES
                    total += segment
                Next
                ' In this path, diameter and the constant are applied once to the whole sum
                ' instead of to each segment.
                result = total * diameter * BinaryResources.GetDouble(10)
            Else
                ' Both widths start at the diameter and are never changed afterwards, so the width
                ' term in each segment is the same along the whole shaft.
                Dim currentWidth As Double = diameter
                Dim previousWidth As Double = diameter
                lastNode = points.X.GetUpperBound(BinaryResources.GetInt(1))
                For node = BinaryResources.GetInt(0) To lastNode Step BinaryResources.GetInt(0)
                    If StressPointDistanceFromNodes(BinaryResources.GetInt(1), node, points) > depth Then Exit For
                    previousNode = node - BinaryResources.GetInt(0)
                    segment = StressPointDistanceFromNodes(previousNode, node, points) * (points.tf_shaftForTorque(node) + points.tf_shaftForTorque(node - BinaryResources.GetInt(0))) * BinaryResources.GetDouble(17) * (currentWidth + previousWidth) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(11) 'AREA 2 TRIANGLES = TRAPEZOID ASSUMING UNIT WIDTH
                    previousWidth = currentWidth
                    total += segment
                Next
                result = total
            End If
            Return result
        End Function

        ''' <summary>
        ''' Sums several resisting contributions expressed as torque: shaft friction, tip friction,
        ''' tip cohesion, helix face cohesion and friction over all plates, and cohesive and
        ''' frictional resistance on the plate at the first index.
        ''' </summary>
        Public Function InstallationTorqueWithFrictionMethod(ByRef stageIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef points As MOD_HelicalPileResults.StressPoint, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef analysis As MOD_HelicalPileResults.HelicalPileResults) As Double
            Dim shaftTorque As Double
            Dim integration, multiplier As Double
            Dim scale As Double = section.ProjectInfo.Span
            'CALCULATE THE TORQUE TO OVERCOME SHEAR STRESS ALONG THE SHAFT (ASSUMED to go to TOE of Shaft)
            For node = BinaryResources.GetInt(0) To points.X.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                ' In each segment, integration and multiplier both grow with the summed shaft
                ' diameters of the two nodes, so a segment's torque share rises with the square of
                ' the shaft width.
                Dim distance As Double = StressPointDistanceFromNodes(node - BinaryResources.GetInt(0), node, points)
                integration = BinaryResources.GetDouble(17) * (points.D_Shaft(node) + points.D_Shaft(node - BinaryResources.GetInt(0))) * scale / BinaryResources.GetDouble(11) 'THE INTEGRATION ALONG THE SHAFT LENGTH
                multiplier = BinaryResources.GetDouble(10) * (points.D_Shaft(node) + points.D_Shaft(node - BinaryResources.GetInt(0))) * scale
                Dim segment = distance * (points.tf_shaftForTorque(node) + points.tf_shaftForTorque(node - BinaryResources.GetInt(0))) * integration * multiplier
                shaftTorque += segment
            Next
            Dim frictionAngle As Double = GeometryHelpers.ToRadians(analysis.MyTipPlate.MySL(stageIndex).FrictionAngle)
            ' Cohesion is multiplied by ProjectInfo.Offset here and in every later cohesion term,
            ' keeping all cohesive terms in the same scaled units.
            Dim cohesion As Double = analysis.MyTipPlate.MySL(stageIndex).Cohesion * section.ProjectInfo.Offset
            Dim shaftDiameter As Double = anchor.Dp * scale

            Dim endArea As Double = BinaryResources.GetDouble(12) * shaftDiameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
            ' Tip friction takes the tip plate's ultimate capacity as the normal force, with a
            ' lever arm proportional to shaft diameter and tan of the tip layer's friction angle.
            Dim tipFriction As Double = analysis.MyTipPlate.CAPGEOULT(stageIndex) * (shaftDiameter / BinaryResources.GetDouble(92)) * Math.Tan(frictionAngle)

            Dim adhesionFactor As Double = BinaryResources.GetDouble(690)
            Dim tipCohesion As Double = adhesionFactor * cohesion * endArea * (shaftDiameter / BinaryResources.GetDouble(92))

            Dim helixFactor As Double = BinaryResources.GetDouble(101)
            ' helixFactor depends on the plate count derived from the array's upper bound: one
            ' value for each of two specific counts and a third for any other count.
            Select Case analysis.MyPlates.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)
                Case BinaryResources.GetInt(0)
                    helixFactor = BinaryResources.GetDouble(101)
                Case BinaryResources.GetInt(3)
                    helixFactor = BinaryResources.GetDouble(629)
                Case Else
                    helixFactor = BinaryResources.GetDouble(50)
            End Select
            Dim cohesionSum, helixCohesion As Double
            Dim frictionSum, helixFriction As Double
            For helix = BinaryResources.GetInt(1) To analysis.MyPlates.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                ' Each helix contributes over the region between its scaled diameter and the
                ' shaft, using the same power of both diameters, so a plate equal in size to the
                ' shaft adds nothing.
                helixCohesion = section.ProjectInfo.Offset * analysis.MyPlates(helix).MySL(stageIndex).Cohesion * ((analysis.MyPlates(helix).D * scale) ^ BinaryResources.GetDouble(43) - shaftDiameter ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(92)
                ' Friction per helix uses the plate's vertical effective stress for the stage, the
                ' count-based factor, and tan of a scaled friction angle.
                helixFriction = analysis.MyPlates(helix).V_SVE(stageIndex) * helixFactor * (Math.Tan(GeometryHelpers.ToRadians(analysis.MyPlates(helix).MySL(stageIndex).FrictionAngle) * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43)) * ((analysis.MyPlates(helix).D * scale) ^ BinaryResources.GetDouble(43) - shaftDiameter ^ BinaryResources.GetDouble(43))) / BinaryResources.GetDouble(92)
                cohesionSum += helixCohesion
                frictionSum += helixFriction
            Next
            Dim bearingFactor As Double = BinaryResources.GetDouble(11)

            Dim referenceStress As Double = BinaryResources.GetDouble(88)
            ' referenceStress is held in one unit system and converted only when the project uses
            ' a different one.
            If section.ProjectInfo.UnitSystem <> BinaryResources.GetInt(3) Then
                referenceStress = referenceStress * UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(3), section.ProjectInfo.UnitSystem)
            End If

            Dim helixDiameter As Double = analysis.MyPlates(BinaryResources.GetInt(1)).D * scale
            Dim plateCohesion As Double
            ' Cohesive plate resistance is added only when the soil cohesion at the first-indexed
            ' plate exceeds the threshold; otherwise plateCohesion stays zero.
            If analysis.MyPlates(BinaryResources.GetInt(1)).MySL(stageIndex).Cohesion > BinaryResources.GetDouble(8) Then
                Dim cohesionFactor As Double = BinaryResources.GetDouble(9) + analysis.MyPlates(BinaryResources.GetInt(1)).MySL(stageIndex).Cohesion * section.ProjectInfo.Offset / referenceStress

                plateCohesion = BinaryResources.GetDouble(304) * cohesionFactor * bearingFactor * adhesionFactor * section.ProjectInfo.Offset * analysis.MyPlates(BinaryResources.GetInt(1)).MySL(stageIndex).Cohesion * (helixDiameter - shaftDiameter) * (BinaryResources.GetDouble(11) * helixDiameter - shaftDiameter) * analysis.MyPlates(BinaryResources.GetInt(1)).T * scale
            End If

            'USE NEXT IF SOIL TYPE SAND OR SILT
            Dim plateFriction As Double
            ' Frictional plate resistance likewise needs a friction angle above the threshold, and
            ' uses the Vesic_Nq factor for that angle with the plate's vertical effective stress
            ' and thickness T. A soil with both cohesion and friction gets both terms.
            If analysis.MyPlates(BinaryResources.GetInt(1)).MySL(stageIndex).FrictionAngle > BinaryResources.GetDouble(8) Then
                Dim frictionFactor As Double = BinaryResources.GetDouble(434) * analysis.MyPlates(BinaryResources.GetInt(1)).MySL(stageIndex).FrictionAngle

                plateFriction = BinaryResources.GetDouble(304) * frictionFactor * bearingFactor * FoundationMath.BearingCapacity.Vesic_Nq(GeometryHelpers.ToRadians(analysis.MyPlates(BinaryResources.GetInt(1)).MySL(stageIndex).FrictionAngle)) * analysis.MyPlates(BinaryResources.GetInt(1)).V_SVE(stageIndex) * (helixDiameter - shaftDiameter) * (BinaryResources.GetDouble(11) * helixDiameter - shaftDiameter) * analysis.MyPlates(BinaryResources.GetInt(1)).T * scale
            End If

            Return tipCohesion + tipFriction + (cohesionSum + frictionSum) + shaftTorque + (plateCohesion + plateFriction)
        End Function

        ' The pile's unbraced length above the ground surface at a stage (moved from the twin PileAnalysisCalculator)
        Public Sub DetermineIntersectionpointOfPileWithSurface(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef SP As MOD_Helical.Helical_Pile, ByRef RES As MOD_HelicalPileResults.HelicalPileResults)

            ' Stays zero unless an intersection is found; it then becomes the straight-line
            ' distance from (SP.X, SP.Z) to the ground intersection.
            Dim DistanceToSurface As Double
            Dim sLine As Double
            Dim Analyze As Boolean

            Dim s1() As Double, S2() As Double
            'so left or right side whichever works
            Dim INTERSECTX As Double
            Dim INTERSECTY As Double
            ' Any error from the ground array or the intersection search jumps to L0, so the
            ' stored length then comes only from any custom extension and the factor.
            On Error GoTo L0
            ' Fills s1 and S2 with the ground surface coordinates for stage MyN, which the
            ' intersection search reads.
            DS.SetGroundSurfaceArray(MyN, s1, S2, True)


            ' Adding 180 degrees leaves the tangent unchanged, so the slope equals tan of the pile
            ' angle; an angle of 45 gives a slope of 1.
            sLine = Math.Tan((SP.Angle + 180) * Math.PI / 180)
            ' Searches first with the last argument True and retries with False only when that
            ' finds nothing.
            Analyze = ModMain.Find_Line_SurfaceIntersection(SP.X, SP.Z, sLine, INTERSECTX, INTERSECTY, s1, S2, True)
            If Not Analyze Then
                Analyze = ModMain.Find_Line_SurfaceIntersection(SP.X, SP.Z, sLine, INTERSECTX, INTERSECTY, s1, S2, False)
            End If
            'to make the calculations simpler - round the intersection values to 8 decimals
            INTERSECTX = Math.Round(INTERSECTX, 8)
            INTERSECTY = Math.Round(INTERSECTY, 8)
            If Analyze Then
                ' For example, a pile point at (0, 0) meeting the surface at (3, -4) gives a
                ' distance of 5.
                DistanceToSurface = Math.Sqrt((SP.X - INTERSECTX) ^ 2 + (SP.Z - INTERSECTY) ^ 2)
                If SP.Z < INTERSECTY Then
                    DistanceToSurface = 0
                    'when pile intersects with installed surface - just make the distance =0
                End If
            End If
L0:
            ' The custom extension LuV is added before scaling, so a distance of 5 with LuV 2 and
            ' kUnbraced 1.5 stores 10.5.
            If SP.UseCustomUnbraced Then DistanceToSurface += SP.LuV

            DistanceToSurface *= SP.kUnbraced

            ' Written at the stage index, so CalculateUnbracedLengths fills one entry per stage.
            RES.Lunbraced(MyN) = DistanceToSurface

        End Sub
    End Class
End Module
