' Finds the extreme fibers of a sliced concrete section measured across a reference axis through a
' center node. It also spreads strain and stress over concrete slices, rebars and void slices, and
' integrates them into a resultant force, a force location and a moment. ReturnPlasticMoment
' drives the sequence: it resets slice results, recomputes centroids and moment arms around
' PlasticPoint, locates extreme fibers, optionally calibrates prestress strains, sets axial
' limits, and then asks ReturnPlasticMomentStrengths for both bending directions.
' LocateNeutralAxis runs GenerateAllSectionStressStrains before IntegrateDetermineResultantForce
' and IntegrateMoments, because both integrations read the Style.Force values that the stress
' generation writes. Slice, Slices, Rebars, SecondaryRebars and PlasticPoint are shared instance
' state that every step reads or rewrites.
Imports System.Drawing.Drawing2D

Partial Module SectionAnalysis
    Partial Public Class SectionState

        ''' <summary>
        ''' Runs one search over the overall contour, which fills outerPositive and outerNegative,
        ''' and then up to three searches that all write into innerPositive and innerNegative:
        ''' primary rebars, secondary rebars and void slices, in that order. Each search starts its
        ''' distance tracking afresh and overwrites an inner node whenever it finds anything on that
        ''' side. The inner node left for a side therefore comes from the last search that found a
        ''' node there, not from the farthest node across all searches.
        ''' </summary>
        Public Sub LocateExtremeFibers(ByRef angle As Double, ByRef center As sNodeCl, ByRef outerPositive As sNodeCl, ByRef outerNegative As sNodeCl, ByRef innerPositive As sNodeCl, ByRef innerNegative As sNodeCl, ByRef hasPositive As Boolean, ByRef hasNegative As Boolean)

            ' Both flags are reset from a resource value before any search. The searches below
            ' assign a different resource value to a flag only when they find a node on that side,
            ' so after this method the flags describe rebar and void hits only.
            hasPositive = CBool(BinaryResources.GetInt(1))                  'Moment in the positive direction
            hasNegative = CBool(BinaryResources.GetInt(1))                  'Moment in the negative direction
            ' The outer-contour search receives these locals instead of hasPositive and
            ' hasNegative, so its hits never change the flags returned to the caller.
            Dim outerHasPositive As Boolean, outerHasNegative As Boolean

            'Searching for extreme fiber of the total section (0 is the overall polygon)
            Dim outerNodes(-1) As sNodeCl
            outerNodes = Me.Slice.Contours(BinaryResources.GetInt(0)).Nodes.ToArray
            ' center and angle define the reference axis. Each returned node sits on the line
            ' through center at the perpendicular offset of the farthest contour node on that
            ' side, not at the contour node itself.
            Me.ExtremeNodesFromAxis(outerNodes, center, angle, outerPositive, outerNegative, outerHasPositive, outerHasNegative)

            'Searching for extreme fiber of the rebars
            If Not Me.Rebars Is Nothing Then                 'First rebar group
                ' The first inner search; its nodes and flags can be replaced by the
                ' secondary-rebar and void searches that follow.
                Me.ExtremeReinforcementNodesFromAxis(Me.Rebars, center, angle, innerPositive, innerNegative, hasPositive, hasNegative)
            End If
            If Not Me.SecondaryRebars Is Nothing Then        'Prestress Rebars
                Dim dummyPositive As New sNodeCl         'dummy variable
                Dim dummyNegative As New sNodeCl         'dummy variable
                ' Uses the same ByRef targets as the primary rebar search, so a secondary bar
                ' found on a side replaces the primary result for that side.
                Me.ExtremeReinforcementNodesFromAxis(Me.SecondaryRebars, center, angle, innerPositive, innerNegative, hasPositive, hasNegative)
            End If
            If Me.Slices.Count > BinaryResources.GetInt(1) Then     'search voids
                ' Each remaining slice is searched through its contour at the same resource index
                ' used for the overall polygon, and the results again go into the inner nodes and
                ' the shared flags.
                For i = BinaryResources.GetInt(1) To Me.Slices.Count - BinaryResources.GetInt(0)
                    outerNodes = Me.Slices(i).Contours(BinaryResources.GetInt(0)).Nodes.ToArray
                    Me.ExtremeNodesFromAxis(outerNodes, center, angle, innerPositive, innerNegative, hasPositive, hasNegative)
                Next
            End If

        End Sub

        ''' <summary>
        ''' For every bar whose projection onto the axis line exists, multiplies the perpendicular
        ''' distance by the side sign from NodePositionFromLine to get a signed offset. It keeps the
        ''' largest and smallest offsets, then rebuilds each output node at that offset's absolute
        ''' value from center along a direction derived from angle. Example: bars at signed offsets
        ''' 0.25 and -0.4, with a start value between them, give maxDistance 0.25 and minDistance
        ''' -0.4. The positive node then lies 0.25 from center and the negative node 0.4 from
        ''' center, each in its own offset direction.
        ''' </summary>
        Public Sub ExtremeReinforcementNodesFromAxis(ByRef bars As RebarPoint(), ByRef center As sNodeCl, ByRef angle As Double, ByRef positiveNode As sNodeCl, ByRef negativeNode As sNodeCl, ByRef hasPositive As Boolean, ByRef hasNegative As Boolean)
            'center is the reference node (Overall Polygon Centroid), angle is the direction of the reference axis
            Dim positiveExtreme As New sNodeCl
            Dim negativeExtreme As New sNodeCl
            Dim projected As New sNodeCl
            Dim side As Integer
            Dim maxDistance As Double
            Dim minDistance As Double
            Dim distance As Double
            Dim barNode As New sNodeCl
            Dim foundPositive As Boolean, foundNegative As Boolean
            ' Both extremes start as copies of center, so a side with no qualifying bar keeps
            ' center's data until the found flags decide whether to use it.
            positiveExtreme = center.clone
            negativeExtreme = center.clone
            ' Both running limits start from the same resource value, so a bar only counts on a
            ' side once its signed offset passes that start value.
            maxDistance = BinaryResources.GetDouble(8)
            minDistance = BinaryResources.GetDouble(8)
            For i = BinaryResources.GetInt(1) To bars.GetUpperBound(BinaryResources.GetInt(1))
                ' FindProjectionPointToLine takes the center's y before its x. Bars for which it
                ' returns False are skipped entirely and affect neither side.
                If GeometryHelpers.FindProjectionPointToLine(center.y, center.x, angle, bars(i).X, bars(i).Y, projected.x, projected.y) Then
                    barNode.x = bars(i).X
                    barNode.y = bars(i).Y
                    ' Measured from the projection on the axis line to the bar, so this is the
                    ' perpendicular distance; its sign is supplied by the side test below.
                    distance = Me.DistanceBetweenNodes(projected, barNode)
                    ' projected is reused to hold the bar's own coordinates once the distance is
                    ' known, because NodePositionFromLine and the clones below need a node at the
                    ' bar position.
                    projected.x = bars(i).X
                    projected.y = bars(i).Y
                    side = Me.NodePositionFromLine(projected, center, angle)
                    ' Uses <= so that, on equal offsets, the later bar replaces the earlier one as
                    ' the negative extreme.
                    If ((distance * side) <= minDistance) Then
                        negativeExtreme = projected.clone
                        minDistance = (distance * side)
                        hasNegative = CBool(BinaryResources.GetInt(0))
                        foundNegative = True
                    End If
                    ' Tested independently of the negative branch, so the same bar may update both
                    ' sides when its offset passes both limits.
                    If ((distance * side) > maxDistance) Then
                        positiveExtreme = projected.clone
                        maxDistance = (distance * side)
                        hasPositive = CBool(BinaryResources.GetInt(0))
                        foundPositive = True
                    End If
                End If
            Next
            ' The flags come in by reference and are only assigned inside the loop, and nothing
            ' clears them. The nodes below are moved only for a side on which this call found a
            ' bar, so a node from an earlier search is otherwise kept.
            If foundPositive Then
                ' Cloning the extreme first keeps its other members. Only x and y are then
                ' replaced by the point at the tracked offset on the perpendicular through center.
                positiveNode = positiveExtreme.clone
                Dim nodeAngle As Double = angle + BinaryResources.GetDouble(12) + BinaryResources.GetDouble(10)
                positiveNode.x = center.x + Math.Abs(maxDistance) * Math.Cos(nodeAngle)
                positiveNode.y = center.y + Math.Abs(maxDistance) * Math.Sin(nodeAngle)
            End If
            If foundNegative Then
                negativeNode = negativeExtreme.clone
                ' Math.Abs is needed because minDistance is signed; the direction alone decides
                ' which side the node lands on.
                Dim nodeAngle As Double = angle + BinaryResources.GetDouble(12)
                negativeNode.x = center.x + Math.Abs(minDistance) * Math.Cos(nodeAngle)
                negativeNode.y = center.y + Math.Abs(minDistance) * Math.Sin(nodeAngle)
            End If

        End Sub

        ''' <summary>
        ''' Same search as ExtremeReinforcementNodesFromAxis but over contour nodes, and each node
        ''' is its own side-test subject. The running limits are uninitialized locals, so they start
        ''' at zero. A node lying on the axis has a product of zero, which satisfies the &lt;= test,
        ''' so it counts as a negative extreme at minDistance 0 and places negativeNode at center.
        ''' Example: nodes with signed offsets 0.5 and -0.2 give maxDistance 0.5 and minDistance
        ''' -0.2.
        ''' </summary>
        Public Sub ExtremeNodesFromAxis(ByRef points() As sNodeCl, ByRef center As sNodeCl, ByRef angle As Double, ByRef positiveNode As sNodeCl, ByRef negativeNode As sNodeCl, ByRef hasPositive As Boolean, ByRef hasNegative As Boolean)
            'center is the reference node (Overall Polygon Centroid), angle is the direction of the reference axis
            Dim positiveExtreme As New sNodeCl
            Dim negativeExtreme As New sNodeCl
            Dim projected As New sNodeCl
            Dim maxDistance As Double, minDistance As Double
            Dim foundPositive As Boolean, foundNegative As Boolean
            positiveExtreme = center.clone
            negativeExtreme = center.clone
            Dim side As Integer
            Dim distance As Double
            ' The loop begins at a different resource index from the rebar version, which reads
            ' bars from another starting element.
            For i = BinaryResources.GetInt(0) To points.GetUpperBound(BinaryResources.GetInt(1))
                If GeometryHelpers.FindProjectionPointToLine(center.y, center.x, angle, points(i).x, points(i).y, projected.x, projected.y) Then
                    distance = Me.DistanceBetweenNodes(projected, points(i))
                    side = Me.NodePositionFromLine(points(i), center, angle)
                    ' Ties resolve to the later node, as in the rebar search.
                    If ((distance * side) <= minDistance) Then
                        negativeExtreme = points(i).clone
                        minDistance = (distance * side)
                        hasNegative = CBool(BinaryResources.GetInt(0))
                        foundNegative = True
                    End If
                    If ((distance * side) > maxDistance) Then
                        positiveExtreme = points(i).clone
                        maxDistance = (distance * side)
                        hasPositive = CBool(BinaryResources.GetInt(0))
                        foundPositive = True
                    End If
                End If
            Next
            ' Gated on the local found flags rather than the ByRef flags, so a flag already set by
            ' an earlier search does not move this node unless this call found something on that
            ' side.
            If foundPositive Then
                positiveNode = positiveExtreme.clone
                Dim nodeAngle As Double = angle + BinaryResources.GetDouble(12) + BinaryResources.GetDouble(10)
                positiveNode.x = center.x + Math.Abs(maxDistance) * Math.Cos(nodeAngle)
                positiveNode.y = center.y + Math.Abs(maxDistance) * Math.Sin(nodeAngle)
            End If
            If foundNegative Then
                negativeNode = negativeExtreme.clone
                Dim nodeAngle As Double = angle + BinaryResources.GetDouble(12)
                negativeNode.x = center.x + Math.Abs(minDistance) * Math.Cos(nodeAngle)
                negativeNode.y = center.y + Math.Abs(minDistance) * Math.Sin(nodeAngle)
            End If
        End Sub

        ''' <summary>
        ''' Seeded variant. knownNegative and knownPositive are scored first, so a contour node only
        ''' replaces a seed when its signed offset is at least as far out on that side. Placement at
        ''' the end tests the ByRef hasPositive and hasNegative, not local found flags. A flag that
        ''' is already set on entry therefore triggers placement even when nothing qualified here,
        ''' and the node is then placed at the offset currently held in maxDistance or minDistance.
        ''' </summary>
        Public Sub ExtremeNodesFromAxis(ByRef points() As sNodeCl, ByRef center As sNodeCl, ByRef angle As Double, ByRef positiveNode As sNodeCl, ByRef negativeNode As sNodeCl, ByRef hasPositive As Boolean, ByRef hasNegative As Boolean, ByRef knownNegative As sNodeCl, ByRef knownPositive As sNodeCl)
            'center is the reference node (Overall Polygon Centroid), angle is the direction of the reference axis
            Dim positiveExtreme As New sNodeCl
            Dim negativeExtreme As New sNodeCl
            Dim projected As New sNodeCl
            Dim maxDistance As Double, minDistance As Double
            ' The extremes start as seed copies, so if no contour node beats a seed, that seed is
            ' the node that gets cloned at placement.
            positiveExtreme = knownPositive.clone
            negativeExtreme = knownNegative.clone
            Dim side As Integer
            Dim distance As Double
            ' Scores the negative seed. minDistance starts at zero, so a seed on the positive side
            ' leaves it at zero while negativeExtreme still holds the seed.
            If GeometryHelpers.FindProjectionPointToLine(center.y, center.x, angle, negativeExtreme.x, negativeExtreme.y, projected.x, projected.y) Then
                distance = Me.DistanceBetweenNodes(projected, negativeExtreme)
                side = Me.NodePositionFromLine(negativeExtreme, center, angle)
                If ((distance * side) <= minDistance) Then
                    minDistance = (distance * side)
                    hasNegative = CBool(BinaryResources.GetInt(0))
                End If
            End If
            ' Scores the positive seed against maxDistance, which also starts at zero, before any
            ' contour node is compared.
            If GeometryHelpers.FindProjectionPointToLine(center.y, center.x, angle, positiveExtreme.x, positiveExtreme.y, projected.x, projected.y) Then
                distance = Me.DistanceBetweenNodes(projected, positiveExtreme)
                side = Me.NodePositionFromLine(positiveExtreme, center, angle)
                If ((distance * side) > maxDistance) Then
                    maxDistance = (distance * side)
                    hasPositive = CBool(BinaryResources.GetInt(0))
                End If
            End If
            For i = BinaryResources.GetInt(0) To points.GetUpperBound(BinaryResources.GetInt(1))
                If GeometryHelpers.FindProjectionPointToLine(center.y, center.x, angle, points(i).x, points(i).y, projected.x, projected.y) Then
                    distance = Me.DistanceBetweenNodes(projected, points(i))
                    side = Me.NodePositionFromLine(points(i), center, angle)
                    If ((distance * side) <= minDistance) Then
                        negativeExtreme = points(i).clone
                        minDistance = (distance * side)
                        hasNegative = CBool(BinaryResources.GetInt(0))
                    End If
                    If ((distance * side) > maxDistance) Then
                        positiveExtreme = points(i).clone
                        maxDistance = (distance * side)
                        hasPositive = CBool(BinaryResources.GetInt(0))
                    End If
                End If
            Next
            ' Uses the ByRef flag, which may have been set by the caller, by the seed checks above
            ' or by the loop.
            If hasPositive Then
                positiveNode = positiveExtreme.clone
                Dim nodeAngle As Double = angle + BinaryResources.GetDouble(12) + BinaryResources.GetDouble(10)
                positiveNode.x = center.x + Math.Abs(maxDistance) * Math.Cos(nodeAngle)
                positiveNode.y = center.y + Math.Abs(maxDistance) * Math.Sin(nodeAngle)
            End If
            If hasNegative Then
                negativeNode = negativeExtreme.clone
                Dim nodeAngle As Double = angle + BinaryResources.GetDouble(12)
                negativeNode.x = center.x + Math.Abs(minDistance) * Math.Cos(nodeAngle)
                negativeNode.y = center.y + Math.Abs(minDistance) * Math.Sin(nodeAngle)
            End If
        End Sub

        ''' <summary>
        ''' Each coordinate difference, z included, is raised to a shared resource exponent; the
        ''' terms are summed and square-rooted. Differing z values therefore add to the result even
        ''' for nodes at the same plan position.
        ''' </summary>
        Public Function DistanceBetweenNodes(ByRef firstNode As sNodeCl, ByRef secondNode As sNodeCl) As Double    'return distance between two sNodeCl nodes
            Return Math.Sqrt(((secondNode.x - firstNode.x) ^ BinaryResources.GetDouble(11)) + ((secondNode.y - firstNode.y) ^ BinaryResources.GetDouble(11)) + ((secondNode.z - firstNode.z) ^ BinaryResources.GetDouble(11)))
        End Function

        ''' <summary>
        ''' Puts a second point one unit from center along angle (radians, as Math.Cos and Math.Sin
        ''' take), then compares a product of that step's components with the sum of three
        ''' point-dependent terms. It returns -1 when the sum exceeds the total, a resource value
        ''' when the sum falls below it, and another resource value only on exact floating-point
        ''' equality. Callers multiply the result by a distance, so the returned values act as
        ''' signs.
        ''' </summary>
        Public Function NodePositionFromLine(ByRef point As sNodeCl, ByRef center As sNodeCl, ByRef angle As Double) As Integer
            Dim areaA As Double, areaB As Double, areaC As Double
            'any point in the model can be defined as lying left, right or on a user defined line
            Dim lineX As Double = center.x + Math.Cos(angle)
            Dim lineY As Double = center.y + Math.Sin(angle)
            Dim total As Double = (lineX - center.x) * (lineY - center.y)
            areaA = (point.x - center.x) * (point.y - center.y)
            areaB = (lineX - point.x) * (lineY - point.y)
            ' Only this term carries the resource multiplier; the other two enter the sum
            ' unscaled.
            areaC = (lineX - point.x) * (point.y - center.y) * BinaryResources.GetDouble(11)
            Dim side As Integer
            ' Three separate Ifs rather than ElseIf. Exactly one of them matches for ordinary
            ' numbers, but if any operand is NaN none match and side keeps its default of zero.
            If (total = (areaA + areaB + areaC)) Then side = BinaryResources.GetInt(1)
            If (total < (areaA + areaB + areaC)) Then side = -1
            If (total > (areaA + areaB + areaC)) Then side = BinaryResources.GetInt(0)
            Return side
        End Function

        ''' <summary>
        ''' Sets outputs to resource defaults, picks a start node for the neutral axis from the two
        ''' edge strains, and generates every slice, rebar and void stress for the strain line
        ''' between nodeA and nodeB. It then integrates force and moment. Under ACI it also selects
        ''' phi by prestress type, scales force and moment by it, and for prestressed sections
        ''' limits the force from below. The returned node is the neutral-axis point; the force,
        ''' moment, plastic node, phi and flags come back through the ByRef parameters.
        ''' </summary>
        Public Function LocateNeutralAxis(ByRef strainA As Double, ByRef strainB As Double, ByRef nodeA As sNodeCl, ByRef nodeB As sNodeCl, ByRef axisAngle As Double, ByRef resultant As Double, ByRef reduction As Double, ByRef plasticNode As sNodeCl, ByRef resultantForce As Double, ByRef resultantMoment As Double, ByRef isFound As Boolean, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef flag As Boolean, ByRef phiFactor As Double, ByRef section As SectionModule.ConcreteSection, ByRef concrete As MaterialRoutines.Material) As sNodeCl

            Dim phi As Double
            Dim neutralNode As New sNodeCl

            'Initializing some values
            phiFactor = BinaryResources.GetDouble(9)
            isFound = CBool(BinaryResources.GetInt(1))
            resultantForce = BinaryResources.GetDouble(8)
            plasticNode = Me.PlasticPoint.clone
            Dim areaValue As Double
            Dim zeroValue As Double
            areaValue = Me.Area

            ' The first branch interpolates along nodeA to nodeB at the point where strain equals
            ' zeroValue. The other two branches are identical: both divide the coordinate sums of
            ' nodeA and nodeB by the same resource value.
            If (If(Not (strainB >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)) And strainA < BinaryResources.GetDouble(8) Then
                zeroValue = BinaryResources.GetDouble(8)
                GeometryHelpers.Find_InterValPoint(zeroValue, nodeA.x, nodeA.y, strainA, nodeB.x, nodeB.y, strainB, neutralNode.x, neutralNode.y)
            ElseIf (If(Not (strainB <= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (strainA <= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)) Then
                neutralNode.x = (nodeB.x + nodeA.x) / BinaryResources.GetDouble(11)
                neutralNode.y = (nodeB.y + nodeA.y) / BinaryResources.GetDouble(11)
            Else
                neutralNode.x = (nodeB.x + nodeA.x) / BinaryResources.GetDouble(11)
                neutralNode.y = (nodeB.y + nodeA.y) / BinaryResources.GetDouble(11)
            End If
            ' Must run before the integrations below, because it writes the Style.Force and
            ' Style.Stress values they sum. The steel material is looked up through RebarMatIndex
            ' instead of being passed in.
            Me.GenerateAllSectionStressStrains(concrete, CountryLookup.RebarSteel(Me.RebarMatIndex), code, strainA, strainB, nodeA, nodeB, axisAngle, section)

            'Searching the axis where the areas in compression are equal to the areas in tension
            isFound = GeometryHelpers.Find_ZeroValFromNodes(nodeA, nodeB, strainA, strainB, neutralNode)
            plasticNode = Me.PlasticPoint.clone
            ' Also rewrites plasticNode's coordinates with the force location computed from the
            ' same slice and rebar forces.
            resultantForce = Me.IntegrateDetermineResultantForce(plasticNode)              'get the initial sum of forces
            resultantMoment = Me.IntegrateMoments(CountryLookup.GeneralInfo())             'get the initial sum of moments
            'Tagging rebar on tension
            If Me.Rebars IsNot Nothing Then
                ' Only inspected when the rebar array reaches the resource index bound and strainB
                ' exceeds the resource threshold.
                If Me.Rebars.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                    If strainB > BinaryResources.GetDouble(8) Then
                        ' GoTo leaves the scan at the first bar marked IsEdge and skips the moment
                        ' reset. The reset only happens when no bar in range is an edge bar.
                        For i2 = BinaryResources.GetInt(1) To Me.Rebars.GetUpperBound(BinaryResources.GetInt(1))
                            If Me.Rebars(i2).IsEdge Then GoTo TaggingDone
                        Next
                        resultantMoment = BinaryResources.GetDouble(8)
                    End If
                End If
TaggingDone:
            End If

            Select Case section.Prestress.PrestressType
                Case BinaryResources.GetInt(0)

                Case BinaryResources.GetInt(3)

            End Select

            If code.IsACI() Then        'the phi value needs to be considered when determining the Neutral Axis
                'Setting the considered Reduction Factor
                Dim steelStrainA As Double, steelStrainB As Double

                ' The literal 0 is compared first, so the GetInt(0) branch below is only taken
                ' when PrestressType differs from 0 but equals that resource value.
                If section.Prestress.PrestressType = 0 Then
                    steelStrainA = CountryLookup.RebarSteel(Me.RebarMatIndex).BaseStrength / CountryLookup.RebarSteel(Me.RebarMatIndex).ElasticModulus
                    ' Yield strain is derived as base strength over elastic modulus, and phi is
                    ' then chosen from strainB against it. The flag passed in may be changed by
                    ' the call.
                    phi = ACI_ReturnPHI(strainB, steelStrainA, code, flag)
                    phiFactor = phi
                ElseIf section.Prestress.PrestressType = BinaryResources.GetInt(0) Then
                    phi = LRFD_ReturnPHIprestress(section.Prestress.PrestressMatType, strainB, strainA, BinaryResources.GetDouble(249))
                    phiFactor = phi
                ElseIf section.Prestress.PrestressType = BinaryResources.GetInt(3) Then
                    steelStrainB = CountryLookup.RebarSteel(Me.RebarMatIndex).BaseStrength / CountryLookup.RebarSteel(Me.RebarMatIndex).ElasticModulus
                    ' The combined prestress case takes the smaller of the reinforcing-steel phi
                    ' and the prestress phi.
                    phi = Math.Min(ACI_ReturnPHI(strainB, steelStrainB, code, flag), LRFD_ReturnPHIprestress(section.Prestress.PrestressMatType, strainB, strainA, BinaryResources.GetDouble(249)))
                    phiFactor = phi
                End If

                'Defining the reduction on the resultant force due to Phi
                resultantForce = resultantForce * phi
                resultantMoment = resultantMoment * phi

                Dim steelStrength As Double = CountryLookup.RebarSteel(Me.RebarMatIndex).BaseStrength
                ' In VB, = binds tighter than And, so this reads flag And (GetInt(1) = 0); the If
                ' yields 1 or 0 and the minus turns that into -1 or 0.
                Dim flagValue As Double = -If(flag And BinaryResources.GetInt(1) = 0, 1, 0)
                Dim maxCompression As Double = ACI_ReturnMaxCompression(concrete.CompressiveStrength, steelStrength, flagValue, section)
                ' flagValue is passed by reference, so the compression routine may change it; flag
                ' is recomputed from whatever value comes back.
                flag = (If(flagValue = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1))
                Dim intPn As Double    'notice that Pn is important to be negative
                intPn = maxCompression

                ' Applies only when there is prestress. headPhi is taken with the same resource
                ' value for both strains and the section's Type as the material argument.
                If section.Prestress.PrestressType <> 0 Then ' include the axial resistance at the head of the section
                    Dim headPhi As Double
                    headPhi = LRFD_ReturnPHIprestress(Me.Type, BinaryResources.GetDouble(680), BinaryResources.GetDouble(680), BinaryResources.GetDouble(249))
                    ' With intPn negative, -headPhi * intPn is positive, and Math.Max keeps the
                    ' larger of it and the phi-scaled force.
                    resultantForce = Math.Max(resultantForce, -headPhi * intPn)
                End If
            End If

            ' Colors are refreshed after all stresses and forces have been generated, so they
            ' reflect this strain state.
            SetBackColorsToSlices()
            SetBackColorsToRebars()

            Return neutralNode
        End Function

        ''' <summary>
        ''' Sums the slice forces whose Force differs from the resource value, the rebar Height
        ''' values used as bar forces, and the void slice forces, then returns the signed total.
        ''' Bars above the resource threshold go to positiveX and positiveY; all other bars, every
        ''' qualifying slice and every qualifying void add to sumX and sumY. plasticNode becomes the
        ''' force-weighted location of the whole set. Example: with slice force -100 at y = 0.2 and
        ''' bar force 60 at y = -0.3 both included, the total is -40 and y = (-20 - 18) / -40 =
        ''' 0.95.
        ''' </summary>
        Public Function IntegrateDetermineResultantForce(ByRef plasticNode As sNodeCl) As Double
            Dim sumX As Double = BinaryResources.GetDouble(8)
            Dim sumY As Double = BinaryResources.GetDouble(8)
            Dim positiveX As Double, positiveY As Double
            Dim polygonForce As Double = BinaryResources.GetDouble(8)
            Dim rebarForce As Double = BinaryResources.GetDouble(8)
            Dim negativeRebarForce As Double = BinaryResources.GetDouble(8)
            Dim positiveRebarForce As Double = BinaryResources.GetDouble(8)
            positiveY = BinaryResources.GetDouble(8)
            positiveX = BinaryResources.GetDouble(8)
            Dim voidForce As Double, positiveVoidForce As Double, negativeVoidForce As Double, totalForce As Double
            Dim negativeCentroid As sNodeCl, positiveCentroid As sNodeCl
            Dim hasNegative As Boolean, hasPositive As Boolean
            Dim negativeTotal As Double, positiveReference As Double
            'Getting Force summation for the polygon
            For l = BinaryResources.GetInt(0) To Me.Slice.SlicedContours.Count - BinaryResources.GetInt(0)
                If Not (Me.Slice.SlicedContours(l).Style.Force = BinaryResources.GetDouble(8)) Then
                    polygonForce = polygonForce + Me.Slice.SlicedContours(l).Style.Force
                    sumX = sumX + (Me.Slice.SlicedContours(l).Style.Force * Me.Slice.SlicedContours(l).Centroid.x)
                    sumY = sumY + (Me.Slice.SlicedContours(l).Style.Force * Me.Slice.SlicedContours(l).Centroid.y)
                End If
            Next
            If Me.Rebars IsNot Nothing Then
                'Getting Force summation for the rebar group 1
                For j = BinaryResources.GetInt(1) To Me.Rebars.GetUpperBound(BinaryResources.GetInt(1))
                    ' Every bar adds to rebarForce; the split below only decides which moment sum
                    ' and which side total it joins.
                    rebarForce = rebarForce + Me.Rebars(j).Height
                    If Me.Rebars(j).Height > BinaryResources.GetDouble(8) Then
                        positiveX = positiveX + (Me.Rebars(j).Height * Me.Rebars(j).X)
                        positiveY = positiveY + (Me.Rebars(j).Height * Me.Rebars(j).Y)
                        positiveRebarForce = positiveRebarForce + Me.Rebars(j).Height
                    Else
                        sumX = sumX + (Me.Rebars(j).Height * Me.Rebars(j).X)
                        sumY = sumY + (Me.Rebars(j).Height * Me.Rebars(j).Y)
                        negativeRebarForce = negativeRebarForce + Me.Rebars(j).Height
                    End If
                Next
            End If
            If Me.SecondaryRebars IsNot Nothing Then
                'Getting Force summation for the prestress rebars
                For j = BinaryResources.GetInt(1) To Me.SecondaryRebars.GetUpperBound(BinaryResources.GetInt(1))
                    rebarForce = rebarForce + Me.SecondaryRebars(j).Height
                    If Me.SecondaryRebars(j).Height > BinaryResources.GetDouble(8) Then
                        positiveX = positiveX + (Me.SecondaryRebars(j).Height * Me.SecondaryRebars(j).X)
                        positiveY = positiveY + (Me.SecondaryRebars(j).Height * Me.SecondaryRebars(j).Y)
                        positiveRebarForce = positiveRebarForce + Me.SecondaryRebars(j).Height
                    Else
                        sumX = sumX + (Me.SecondaryRebars(j).Height * Me.SecondaryRebars(j).X)
                        sumY = sumY + (Me.SecondaryRebars(j).Height * Me.SecondaryRebars(j).Y)
                        negativeRebarForce = negativeRebarForce + Me.SecondaryRebars(j).Height
                    End If
                Next
            End If
            'Getting Force summation for the voids
            If Me.Slices.Count > BinaryResources.GetInt(1) Then
                For vni = BinaryResources.GetInt(1) To Me.Slices.Count - BinaryResources.GetInt(0)
                    For l = BinaryResources.GetInt(0) To Me.Slices(vni).SlicedContours.Count - BinaryResources.GetInt(0)
                        If Not (Me.Slices(vni).SlicedContours(l).Style.Force = BinaryResources.GetDouble(8)) Then
                            ' Void moments always go to sumX and sumY, while their forces are also
                            ' split by sign into positiveVoidForce and negativeVoidForce for the
                            ' centroid divisors below.
                            voidForce = voidForce + Me.Slices(vni).SlicedContours(l).Style.Force
                            sumX = sumX + (Me.Slices(vni).SlicedContours(l).Style.Force * Me.Slices(vni).SlicedContours(l).Centroid.x)
                            sumY = sumY + (Me.Slices(vni).SlicedContours(l).Style.Force * Me.Slices(vni).SlicedContours(l).Centroid.y)
                        End If
                        ' Uses >=, so a void force equal to the threshold is counted as positive.
                        If (Me.Slices(vni).SlicedContours(l).Style.Force >= BinaryResources.GetDouble(8)) Then
                            positiveVoidForce = positiveVoidForce + Me.Slices(vni).SlicedContours(l).Style.Force
                        Else
                            negativeVoidForce = negativeVoidForce + Me.Slices(vni).SlicedContours(l).Style.Force
                        End If

                    Next
                Next
            End If
            totalForce = rebarForce + polygonForce + voidForce
            negativeCentroid = New sNodeCl
            positiveCentroid = New sNodeCl
            negativeTotal = polygonForce + negativeRebarForce + negativeVoidForce
            ' The negative centroid divides sumX and sumY by the polygon, negative-rebar and
            ' negative-void totals. A zero divisor is skipped, which leaves that centroid at the
            ' new node's coordinates and its flag unset.
            If (negativeTotal <> BinaryResources.GetDouble(8)) Then       'these numbers are torque arms (dist from the center to the application location)
                negativeCentroid.y = sumY / negativeTotal
                negativeCentroid.x = sumX / negativeTotal
                hasNegative = CBool(BinaryResources.GetInt(0))
            End If
            ' The positive divisor includes positiveVoidForce, while positiveX and positiveY only
            ' collect bar moments.
            If ((positiveRebarForce + positiveVoidForce) > BinaryResources.GetDouble(8)) Then   'these numbers are torque arms (dist from the center to the application location)
                positiveCentroid.y = positiveY / (positiveRebarForce + positiveVoidForce)
                positiveCentroid.x = positiveX / (positiveRebarForce + positiveVoidForce)
                hasPositive = CBool(BinaryResources.GetInt(0))
                positiveReference = positiveRebarForce
            End If
            ' Whichever of the three placement blocks runs last decides plasticNode, because each
            ' one overwrites x and y.
            If hasPositive And hasNegative Then
                If (totalForce = BinaryResources.GetDouble(8)) Then
                    plasticNode.x = BinaryResources.GetDouble(17) * (negativeCentroid.x + positiveCentroid.x)
                    plasticNode.y = BinaryResources.GetDouble(17) * (negativeCentroid.y + positiveCentroid.y)
                Else
                    plasticNode.x = BinaryResources.GetDouble(17) * (negativeCentroid.x + positiveCentroid.x) * Math.Min(positiveReference, Math.Abs(negativeTotal))
                    plasticNode.y = BinaryResources.GetDouble(17) * (negativeCentroid.y + positiveCentroid.y) * Math.Min(positiveReference, Math.Abs(negativeTotal))
                End If
            End If
            ' Both remaining blocks set plasticNode to the combined weighted location. If
            ' totalForce is zero, Double division gives infinity or NaN here rather than raising
            ' an exception.
            If (If(hasPositive, 1, 0) = BinaryResources.GetInt(1)) And hasNegative Then
                plasticNode.x = (sumX + positiveX) / totalForce
                plasticNode.y = (sumY + positiveY) / totalForce
            End If
            If hasPositive And (If(hasNegative, 1, 0) = BinaryResources.GetInt(1)) Then
                plasticNode.x = (sumX + positiveX) / totalForce
                plasticNode.y = (sumY + positiveY) / totalForce
            End If
            Return totalForce
        End Function

        ''' <summary>
        ''' Adds slice force times centroid Magnitude, bar Height times Offset for both bar groups,
        ''' and void slice force times centroid Magnitude, then multiplies the sum by info.Span. The
        ''' result therefore depends on the arms set earlier by PlaceMomentArmsToSlicesAndRebars.
        ''' </summary>
        Public Function IntegrateMoments(ByRef info As ProjectInfoHelper.ProjectInfo2) As Double
            Dim polygonMoment As Double
            Dim rebarMoment As Double
            Dim voidMoment As Double
            For l = BinaryResources.GetInt(1) To Me.Slice.SlicedContours.Count - BinaryResources.GetInt(0)            'Getting Moment summation for the polygon
                If Not (Me.Slice.SlicedContours(l).Style.Force = BinaryResources.GetDouble(8)) Then
                    polygonMoment = polygonMoment + Me.Slice.SlicedContours(l).Style.Force * Me.Slice.SlicedContours(l).Centroid.Magnitude
                End If
            Next
            If Me.Rebars IsNot Nothing Then           'Getting Moment summation for the rebar group 1
                For t = BinaryResources.GetInt(1) To Me.Rebars.GetUpperBound(BinaryResources.GetInt(1))
                    ' Offset supplies the bar's arm, so the bar moments depend on arms placed
                    ' before this call.
                    rebarMoment = rebarMoment + (Me.Rebars(t).Height * Me.Rebars(t).Offset)
                Next
            End If

            If Me.SecondaryRebars IsNot Nothing Then         'Getting Moment summation for the prestress rebars
                For t = BinaryResources.GetInt(1) To Me.SecondaryRebars.GetUpperBound(BinaryResources.GetInt(1))
                    rebarMoment = rebarMoment + (Me.SecondaryRebars(t).Height * Me.SecondaryRebars(t).Offset)
                Next
            End If

            Dim index As Integer
            index = -1
            Dim forces() As Double
            Dim arms() As Double
            Dim stresses() As Double
            Dim strainValues() As Double
            Dim heights() As Double

            Dim sliceMoment As Double

            If Me.Slices.Count > BinaryResources.GetInt(1) Then
                For cell = BinaryResources.GetInt(1) To Me.Slices.Count - BinaryResources.GetInt(0)            'Getting Moment summation for void
                    For l = BinaryResources.GetInt(1) To Me.Slices(cell).SlicedContours.Count - BinaryResources.GetInt(0)
                        If Not (Me.Slices(cell).SlicedContours(l).Style.Force = BinaryResources.GetDouble(8)) Then
                            ' Only slices whose force differs from the resource value contribute
                            ' to voidMoment.
                            sliceMoment = Me.Slices(cell).SlicedContours(l).Style.Force * Me.Slices(cell).SlicedContours(l).Centroid.Magnitude

                            'for steel rebar of voids
                            index = index + BinaryResources.GetInt(0)
                            ReDim Preserve forces(index + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve arms(index + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve stresses(index + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve strainValues(index + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve heights(index + BinaryResources.GetInt(0) - 1)
                            voidMoment = voidMoment + sliceMoment
                            forces(index) = Me.Slices(cell).SlicedContours(l).Style.Force
                            arms(index) = Me.Slices(cell).SlicedContours(l).Centroid.Magnitude
                            heights(index) = Me.Slices(cell).SlicedContours(l).Centroid.y
                            strainValues(index) = Me.Slices(cell).SlicedContours(l).Style.Strain
                            stresses(index) = Me.Slices(cell).SlicedContours(l).Style.Stress

                        End If
                    Next
                Next
            End If

            ' Every part is scaled by the same info.Span factor before being returned.
            Return (rebarMoment + polygonMoment + voidMoment) * info.Span
        End Function

        ''' <summary>
        ''' The order of the steps matters. Slice results are cleared and centroids recomputed
        ''' before moment arms are placed around PlasticPoint. Extreme fibers must be known before
        ''' the prestress losses and strain calibration, which use negativeFiber and positiveFiber.
        ''' Axial limits and the flag are settled before the two strength calls. Both capacities
        ''' come back as absolute values.
        ''' </summary>
        Public Sub ReturnPlasticMoment(ByRef angle As Double, ByRef inputA As Double, ByRef inputB As Double, ByRef concrete As MaterialRoutines.Material, ByRef steel As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef flag As Boolean, ByRef section As SectionModule.ConcreteSection, ByRef concreteMaterials As MaterialRoutines.Material(), ByRef steelMaterials As MaterialRoutines.Material(), ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef positiveCapacity As Double, ByRef negativeCapacity As Double)

            ' 1. SAFETY CHECK TO AVOID ERRORS WHEN NO PRESTRESS IS PRESENT
            If section.Prestress.PrestressType = 0 Then
                ' Clearing the secondary bars makes every later loop that checks SecondaryRebars
                ' for Nothing skip them for non-prestressed sections.
                Me.SecondaryRebars = Nothing
            End If

            Dim usePrestress As Boolean    'setting up the rebar stresses that are in tension to consider prestress
            ' Both prestress types switch on the tension adjustment below; any other type leaves
            ' usePrestress at its default.
            If section.Prestress.PrestressType = BinaryResources.GetInt(0) Then usePrestress = CBool(BinaryResources.GetInt(0))
            If section.Prestress.PrestressType = BinaryResources.GetInt(3) Then usePrestress = CBool(BinaryResources.GetInt(0))

            Dim positiveFiber As New sNodeCl   'extreme fiber of the section on the positive side
            Dim negativeFiber As New sNodeCl   'extreme fiber of the section on the negative side
            Dim positiveRebar As New sNodeCl   'extreme rebar or void node on the positive side
            Dim negativeRebar As New sNodeCl   'extreme rebar or void node on the negative side
            Dim spareNode As New sNodeCl

            Me.ResetAllSliceResults()
            Me.CalculateSliceCentroidsAreas()       'Recalculate slice centroids to determine slice moment arms
            ' Arms are measured from PlasticPoint at the given angle, so IntegrateMoments later
            ' sums moments about that point.
            Me.PlaceMomentArmsToSlicesAndRebars(Me.PlasticPoint, angle)

            ' 2. LOCATION OF BOUNDARY NODES FOR MOMENTS (AXIS DEPENDENT)
            Dim hasPositive As Boolean, hasNegative As Boolean
            ' PlasticPoint serves as the axis center. The inner extremes found here (rebars,
            ' secondary bars or voids) are what ReturnPlasticMomentStrengths receives in step 5.
            Me.LocateExtremeFibers(angle, Me.PlasticPoint, positiveFiber, negativeFiber, positiveRebar, negativeRebar, hasPositive, hasNegative)  'Locating extreme fibers and using a linear interpolation to get strain

            ' 3. ADJUSTING PRESTRESS
            If usePrestress Then
                Dim rebarAngle As Double, lossA As Double, lossB As Double, fiberDistance As Double
                If section.Prestress.jackAtStressLimit Then
                    ' 3a. JACKING AT STRESS LIMIT
                    For index = BinaryResources.GetInt(1) To Me.SecondaryRebars.GetUpperBound(BinaryResources.GetInt(1))
                        ' Jacking tension is the section's jack percentage times the bar's Weight,
                        ' divided by a resource value.
                        Me.SecondaryRebars(index).Tension = section.Prestress.jackPercentage * Me.SecondaryRebars(index).Weight / BinaryResources.GetDouble(88)
                    Next
                Else
                    ' 3b. TRANSFER STRESS
                    For index = BinaryResources.GetInt(1) To Me.SecondaryRebars.GetUpperBound(BinaryResources.GetInt(1))
                        ' This test reads PrestressMatType, while the two ElseIf tests read
                        ' PrestressType, so the material test takes precedence for every bar.
                        If section.Prestress.PrestressMatType = 0 Then
                            Me.SecondaryRebars(index).Tension = BinaryResources.GetDouble(234) * Me.SecondaryRebars(index).Weight
                        ElseIf section.Prestress.PrestressType = BinaryResources.GetInt(0) Then
                            Me.SecondaryRebars(index).Tension = BinaryResources.GetDouble(58) * Me.SecondaryRebars(index).Weight
                        ElseIf section.Prestress.PrestressType = BinaryResources.GetInt(3) Then
                            Me.SecondaryRebars(index).Tension = BinaryResources.GetDouble(2) * Me.SecondaryRebars(index).Weight
                        End If
                    Next
                End If
                ' 3c. IMMEDIATE LOSS CALCULATION
                Me.calculateLosesLFRD(concrete, negativeFiber, positiveFiber, section, concreteMaterials, info)
                ' 3d. PRESTRESS STRAIN CALIBRATION
                fiberDistance = Me.DistanceBetweenNodes(negativeFiber, positiveFiber)
                ' lossA and lossB start at zero as locals and are passed by reference, then reused
                ' for every bar in the loop below.
                Me.prestress_strain_Concrete_calc(concrete, steel, lossA, lossB, negativeFiber, fiberDistance, angle)
                ' 3e. NET STRAIN CALCULATION
                For index = BinaryResources.GetInt(1) To Me.SecondaryRebars.GetUpperBound(BinaryResources.GetInt(1))
                    ' The same offset angle is recomputed for each bar; it does not depend on the
                    ' bar.
                    rebarAngle = angle + BinaryResources.GetDouble(12)
                    Dim rebarStrain As Double = Me.ReturnStrainAtRebar(Me.SecondaryRebars(index), positiveFiber, rebarAngle, negativeFiber, lossA, lossB)
                    ' The net strain, Curvature minus the strain at the bar, is stored in the
                    ' bar's Area member.
                    Me.SecondaryRebars(index).Area = Me.SecondaryRebars(index).Curvature - rebarStrain
                Next
            End If
            ' 4. DETERMINE AXIAL LIMITS
            Me.PaxialMax(concrete, steel, code, section, info)
            Dim flagValue As Double
            If code.IsACI() Then
                ' Same precedence as in LocateNeutralAxis: flag And (GetInt(1) = 0), negated into
                ' -1 or 0. flag is rebuilt from the value the compression routine leaves in
                ' flagValue.
                flagValue = -If(flag And BinaryResources.GetInt(1) = 0, 1, 0)
                Dim maxCompression As Double = Me.ACI_ReturnMaxCompression(concreteMaterials(Me.ConcMatIndex).CompressiveStrength, steelMaterials(Me.RebarMatIndex).BaseStrength, flagValue, section)
                flag = (If(flagValue = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1))
            End If
            ' Not an ElseIf, so a code that answered True to both checks would run both blocks,
            ' and the CSA result would set flag last.
            If code.IsCSA() Then
                flagValue = -If(flag And BinaryResources.GetInt(1) = 0, 1, 0)
                Dim maxCompression As Double = Me.CSA_ReturnMaxCompression(concreteMaterials(Me.ConcMatIndex).CompressiveStrength, steelMaterials(Me.RebarMatIndex).BaseStrength, flagValue, section, info)
                flag = (If(flagValue = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1))
            End If

            ' 5. PLASTIC MOMENT STRENGTHS
            Dim strengthNode As New sNodeCl
            Dim unusedNode As New sNodeCl
            Dim valueA As Double, valueB As Double, valueC As Double
            Dim stateFlag As Boolean
            Dim positiveMoment As Double     'Positive moment capacity
            Dim negativeMoment As Double     'Negative moment capacity
            ' The two calls differ only in the order of the extreme nodes: positiveRebar first
            ' gives the positive capacity, and the swapped order gives the negative one.
            ' strengthNode, valueA to valueC and stateFlag are shared scratch outputs, so after
            ' the second call they hold its values.
            positiveMoment = Me.ReturnPlasticMomentStrengths(inputA, inputB, positiveRebar, negativeRebar, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, strengthNode, valueA, valueB, stateFlag, code, flag, valueC, section, concreteMaterials(Me.ConcMatIndex), steelMaterials, info, Me.PlasticPoint)
            negativeMoment = Me.ReturnPlasticMomentStrengths(inputA, inputB, negativeRebar, positiveRebar, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, strengthNode, valueA, valueB, stateFlag, code, flag, valueC, section, concreteMaterials(Me.ConcMatIndex), steelMaterials, info, Me.PlasticPoint)
            ' Only magnitudes are returned, so the sign conventions of the two calls do not reach
            ' the caller.
            positiveCapacity = Math.Abs(positiveMoment)
            negativeCapacity = Math.Abs(negativeMoment)
            Dim generalType As Integer = code.GeneralType
            Select Case generalType
                Case BinaryResources.GetInt(2)

            End Select

        End Sub

        ''' <summary>
        ''' Gets the block-stress parameters for the design code and sets the code-dependent integer
        ''' that goes to the slice and rebar stress routines. It fills every concrete slice and
        ''' every rebar, then treats each further slice as steel using its SteelBeams entry.
        ''' Set_BlockStress_Parameters fills its first ByRef with alpha and its second with beta.
        ''' Because intB1 is passed first, intB1 holds alpha and intA1 holds beta when they go on as
        ''' blockA and blockB.
        ''' </summary>
        Public Sub GenerateAllSectionStressStrains(ByRef concrete As MaterialRoutines.Material, ByRef steel As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef strainA As Double, ByRef strainB As Double, ByRef nodeA As sNodeCl, ByRef nodeB As sNodeCl, ByRef angle As Double, ByRef section As SectionModule.ConcreteSection)
            ' Generate all the strain and stress distributions in all slices and rebars
            Dim intA1 As Double, intB1 As Double
            Dim intDeltaRotulation As Integer = BinaryResources.GetInt(1)
            Me.Set_BlockStress_Parameters(intB1, intA1, concrete.CompressiveStrength, code, CountryLookup.GeneralInfo(), section.Type)  'get the general information of the set up
            If (code.IsACI() = True) Then intDeltaRotulation = BinaryResources.GetInt(3)
            ' steel is ByRef, so this replacement of UltimateStrain also changes the caller's
            ' material.
            If (steel.UltimateStrain = BinaryResources.GetDouble(8)) Then steel.UltimateStrain = BinaryResources.GetDouble(1840)
            ' Slices are generated before rebars; both receive the same strain line and block
            ' parameters.
            Me.GenerateAllSliceStressStrains(concrete, code, strainA, strainB, nodeA, nodeB, angle, intA1, intB1, intDeltaRotulation)
            Me.CalculateAllRebarStressesAndStrains(steel, concrete, code, strainA, strainB, nodeA, nodeB, angle, intA1, intB1, intDeltaRotulation)

            Dim voidSteel As MaterialRoutines.Material 'dummy
            If Not Me.Slices Is Nothing Then
                ' The loop index picks both the slice and section.SteelBeams, so the two
                ' collections must line up index by index.
                For vR = BinaryResources.GetInt(1) To Me.Slices.Count - BinaryResources.GetInt(0)          'In the case that there are voids
                    ' voidSteel is reused across iterations; only these three members are set each
                    ' time, so any other member keeps its previous value.
                    voidSteel.ElasticModulus = section.SteelBeams(vR).SteelSection.E
                    voidSteel.BaseStrength = section.SteelBeams(vR).SteelSection.Fy
                    voidSteel.UltimateStrain = BinaryResources.GetDouble(1840)
                    CalculatePolySteelStressStrain(Me.Slices(vR), voidSteel, code, strainA, strainB, nodeA, nodeB, angle)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Resets the overall contour's force, then for each sliced contour with area above the
        ''' resource threshold computes its strain and stress and adds its force to that contour
        ''' total. Slices at or below the threshold keep whatever results they already hold and add
        ''' nothing to the total.
        ''' </summary>
        Public Sub GenerateAllSliceStressStrains(ByRef concrete As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef strainA As Double, ByRef strainB As Double, ByRef nodeA As sNodeCl, ByRef nodeB As sNodeCl, ByRef angle As Double, ByRef blockA As Double, ByRef blockB As Double, ByRef delta As Integer)
            ' Find the average strain at the concrete slice centroid
            Dim sliceAngle As Double = angle + BinaryResources.GetDouble(12)

            ' The total must be cleared first because the loop only adds to it; without the reset
            ' a repeated call would accumulate earlier forces.
            Me.Slice.Contours(BinaryResources.GetInt(0)).Style.Force = BinaryResources.GetDouble(8)
            For k = BinaryResources.GetInt(0) To Me.Slice.SlicedContours.Count - BinaryResources.GetInt(0)
                ' CALCULATE CONCRETE SLICE AVERAGE STRAIN AND STRESS
                If Me.Slice.SlicedContours(k).area > BinaryResources.GetDouble(8) Then
                    Me.GenerateStrainAtConcreteSlice(Me.Slice.SlicedContours(k), strainA, strainB, nodeA, nodeB, sliceAngle)
                    ' strainA is passed as a separate argument besides the slice, so the stress
                    ' routine receives an edge strain as well as the slice's own.
                    Me.CalculateConcreteStressOnSliceDueToStrain(Me.Slice.SlicedContours(k), concrete, code, blockA, blockB, delta, strainA)
                    Me.Slice.Contours(BinaryResources.GetInt(0)).Style.Force += Me.Slice.SlicedContours(k).Style.Force
                End If
            Next

            Dim xValues() As Single
            Dim yValues() As Single
            Dim strainValues() As Single
            Dim stressValues() As Single
            Dim areaValues() As Single

            ReDim xValues(0 To Me.Slice.SlicedContours.Count - 1)
            ReDim yValues(0 To Me.Slice.SlicedContours.Count - 1)
            ReDim strainValues(0 To Me.Slice.SlicedContours.Count - 1)
            ReDim stressValues(0 To Me.Slice.SlicedContours.Count - 1)
            ReDim areaValues(0 To Me.Slice.SlicedContours.Count - 1)

            For i As Integer = BinaryResources.GetInt(0) To Me.Slice.SlicedContours.Count - BinaryResources.GetInt(0)
                xValues(i) = Me.Slice.SlicedContours(i).Centroid.x
                yValues(i) = Me.Slice.SlicedContours(i).Centroid.y
                strainValues(i) = Me.Slice.SlicedContours(i).Style.Strain
                stressValues(i) = Me.Slice.SlicedContours(i).Style.Stress
                areaValues(i) = Me.Slice.SlicedContours(i).area
            Next

        End Sub

        ''' <summary>
        ''' blockBeta gets a resource default, and then the first matching code family replaces both
        ''' parameters. If no family matches, blockAlpha is left exactly as the caller passed it,
        ''' and blockBeta keeps the default.
        ''' </summary>
        Public Sub Set_BlockStress_Parameters(ByRef blockAlpha As Double, ByRef blockBeta As Double, ByRef fc As Double, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef sectionType As Integer)

            blockBeta = BinaryResources.GetDouble(9)
            If code.IsEC2() Then
                ' For EC2, the lambda-named result goes into blockBeta and the n-named result into
                ' blockAlpha.
                blockBeta = EC2_ReturnBlockLamda(fc, info)         'here the pressure coefficient is equivalent to lambda
                blockAlpha = EC2_ReturnBlock_n(fc, info)
            ElseIf code.IsACI() Then
                blockBeta = ACI_ReturnB1(fc, info)
                blockAlpha = BinaryResources.GetDouble(251)
            ElseIf code.IsAS3600_2018() Then
                blockBeta = AS3600_2018_gamma(fc, info)
                ' For AS3600 2018, alpha is the code's alpha2 value, which also depends on the
                ' section type, multiplied by a resource factor.
                blockAlpha = BinaryResources.GetDouble(247) * AS3600_2018_Alpha2(fc, info, sectionType)
            ElseIf code.IsCSA() Then
                blockBeta = CSA_ReturnB1(fc, info)
                blockAlpha = CSA_ReturnA1(fc, info)
            End If

        End Sub

        ''' <summary>
        ''' Projects lineNode onto the line through referenceNode at angle, then measures the
        ''' distance from that projection to referenceNode and the distance from referenceNode to
        ''' targetNode. It hands both distances, with strainA and strainB, to Find_VALinBetweenX,
        ''' starting from a resource value. When no projection is found the result stays at the
        ''' Double default of zero.
        ''' </summary>
        Public Function ReturnStrainAtNode(ByRef lineNode As sNodeCl, ByRef referenceNode As sNodeCl, ByRef angle As Double, ByRef targetNode As sNodeCl, ByRef strainA As Double, ByRef strainB As Double) As Double
            'this function finds the strain at a given node
            'referenceNode is one of the extreme points (just reference), targetNode is the point where the strain is wanted
            Dim projected As New sNodeCl
            Dim strainAtNode As Double  'this variable is to calculate the strain at a specific node
            If SectionAnalysis.Snode_FindProjectionPointToLine(referenceNode, angle, lineNode, projected) Then
                Dim axisDistance As Double = Me.DistanceBetweenNodes(projected, referenceNode)
                Dim nodeDistance As Double = Me.DistanceBetweenNodes(referenceNode, targetNode)
                Dim startValue As Double = BinaryResources.GetDouble(8)
                ' axisDistance is the span over which the strain runs from strainA to strainB, and
                ' nodeDistance is where the target lies along it.
                strainAtNode = GeometryHelpers.Find_VALinBetweenX(axisDistance, startValue, strainA, nodeDistance, strainB)
            End If
            Return strainAtNode
        End Function
    End Class

End Module
