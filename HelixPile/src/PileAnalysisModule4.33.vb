Imports System.Math
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports ExtensionMethods
Imports RenveVo
Imports SP_Corelibrary


Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' For each settlement, reads the load of one plate curve, chosen by a BinaryResources
        ''' index, at that settlement. It then runs the nonlinear shaft springs between firstNode
        ''' and lastNode, which are both set from the same BinaryResources index, and stores the
        ''' resulting displacement as y. The call's returned load is not assigned. Because
        ''' IterateShaftSprings_P_NLshaft copies its pressure argument into a local before summing,
        ''' P holds the plate load alone.
        ''' </summary>
        Public Sub IterateSettlementsPlateBaseNoShaft_NLstrSECTION(ByRef baseResponse As MOD_HelicalPileResults.PYresponse, ByRef plateCurves() As MOD_HelicalPileResults.PYresponse, ByRef shaftCurves() As MOD_HelicalPileResults.PYresponse, ByRef shaftSprings As List(Of MOD_HelicalPileResults.PYresponse), ByRef baseStiffness As Double, ByRef settlements() As Double, Optional ByVal appendPullout As Boolean = False, Optional ByVal divisions As Integer = 25)
            Dim idx As Integer
            Dim lastSettlement As Integer = settlements.GetUpperBound(BinaryResources.GetInt(1))
            plateCurves.GetUpperBound(BinaryResources.GetInt(1))
            ResizePYresponse(baseResponse, lastSettlement)
            shaftCurves.GetUpperBound(BinaryResources.GetInt(1))
            baseResponse.y(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            baseResponse.P(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            shaftCurves.GetUpperBound(BinaryResources.GetInt(1))
            Dim curveIndex As Integer
            Dim settlement As Double, shaftSettlement As Double
            Dim pressure As Double
            Dim firstNode As Integer, lastNode As Integer
            For idx = BinaryResources.GetInt(0) To lastSettlement
                firstNode = BinaryResources.GetInt(1)
                lastNode = BinaryResources.GetInt(1)
                curveIndex = BinaryResources.GetInt(1)
                settlement = settlements(idx)
                pressure = ReturnPatY(plateCurves(curveIndex), settlement)
                ' The springsOnly argument here is a comparison of a BinaryResources integer with
                ' zero.
                IterateShaftSprings_P_NLshaft(pressure, settlement, shaftCurves, shaftSprings, firstNode, lastNode, shaftSettlement, BinaryResources.GetInt(0) <> 0)
                baseResponse.y(idx) = shaftSettlement
                baseResponse.P(idx) = pressure
            Next
        End Sub

        ''' <summary>
        ''' Works like IterateSettlementsDetailedMethod, except that each shaft spring is a whole
        ''' P-y curve in shaftSprings, read backward through ReturnYatP, rather than a single
        ''' stiffness. springsOnly skips the friction curves so that only spring displacements are
        ''' summed. appendPullout plays the role of IsBetaTwo and places partial-shaft points in
        ''' front of the curve.
        ''' </summary>
        Public Sub IterateSettlementsDetailedMethod_NLstrSECTION(ByVal springsOnly As Boolean, ByRef baseResponse As MOD_HelicalPileResults.PYresponse, ByRef plateCurves() As MOD_HelicalPileResults.PYresponse, ByRef shaftCurves() As MOD_HelicalPileResults.PYresponse, ByRef shaftSprings As List(Of MOD_HelicalPileResults.PYresponse), ByRef baseStiffness As Double, ByRef settlements() As Double, Optional ByVal appendPullout As Boolean = False, Optional ByVal divisions As Integer = 25)
            Dim shaftSettlement As Double
            Dim reverseCurve As MOD_HelicalPileResults.PYresponse
            Dim idx As Integer
            Dim lastSettlement As Integer = settlements.GetUpperBound(BinaryResources.GetInt(1))
            Dim curveIndex As Integer
            Dim lastCurve As Integer = plateCurves.GetUpperBound(BinaryResources.GetInt(1))
            ' baseResponse gets one point per settlement, zeroed by ResizePYresponse.
            ResizePYresponse(baseResponse, lastSettlement)
            Dim lastShaft As Integer = shaftCurves.GetUpperBound(BinaryResources.GetInt(1))
            baseResponse.y(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            baseResponse.P(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            Dim settlement As Double, pressure As Double
            Dim firstNode As Integer, lastNode As Integer
            For idx = BinaryResources.GetInt(0) To lastSettlement
                firstNode = BinaryResources.GetInt(1)
                lastNode = BinaryResources.GetInt(1)
                curveIndex = BinaryResources.GetInt(1)
                settlement = settlements(idx)
                ' Each pass starts from the plate curve at a BinaryResources start index, read at
                ' the imposed settlement.
                pressure = ReturnPatY(plateCurves(curveIndex), settlement)
                ' The plate loop runs only when lastCurve exceeds a BinaryResources count.
                ' Otherwise all shaft nodes are summed in the group that follows.
                If lastCurve > BinaryResources.GetInt(1) Then
                    For curveIndex = BinaryResources.GetInt(0) To lastCurve
                        ' Nodes are taken while their POS does not exceed the plate's, stopping at
                        ' a node whose POS matches after rounding or at lastShaft. lastNode
                        ' advances by a BinaryResources step and keeps its place for the next
                        ' plate, so shaftCurves must be ordered by POS.
                        Do While shaftCurves(lastNode).POS <= plateCurves(curveIndex).POS
                            If Math.Round(plateCurves(curveIndex).POS, BinaryResources.GetInt(2)) = Math.Round(shaftCurves(lastNode).POS, BinaryResources.GetInt(2)) Then Exit Do
                            lastNode += BinaryResources.GetInt(0)
                            If lastNode = lastShaft Then Exit Do
                        Loop
                        ' The group's load and settlement replace the running values. The plate's
                        ' own load at the new settlement is then added, and firstNode moves past
                        ' the group.
                        pressure = IterateShaftSprings_P_NLshaft(pressure, settlement, shaftCurves, shaftSprings, firstNode, lastNode, shaftSettlement, springsOnly)
                        settlement = shaftSettlement
                        firstNode = lastNode + BinaryResources.GetInt(0)
                        pressure += ReturnPatY(plateCurves(curveIndex), settlement)
                    Next
                End If
                ' Nodes after the last plate's group are summed as one final group ending at
                ' lastShaft.
                If firstNode < lastShaft Then
                    lastNode = lastShaft
                    pressure = IterateShaftSprings_P_NLshaft(pressure, settlement, shaftCurves, shaftSprings, firstNode, lastNode, shaftSettlement, springsOnly)
                    settlement = shaftSettlement
                End If
                ' When baseStiffness exceeds a BinaryResources threshold, DX_Spring's displacement
                ' under the full load is added to the settlement.
                If baseStiffness > BinaryResources.GetDouble(8) Then
                    settlement += DX_Spring(pressure, baseStiffness)
                End If
                baseResponse.y(idx) = settlement
                baseResponse.P(idx) = pressure
            Next
            ' appendPullout builds extra points from partial shaft lengths beyond the last plate
            ' and places them in front of the curve. Only points below its first stored point are
            ' kept.
            If appendPullout Then
                Dim firstShaftNode As Integer = BinaryResources.GetInt(1)
                For idx = BinaryResources.GetInt(1) To lastShaft
                    ' firstShaftNode is the first node whose POS exceeds the last plate curve's
                    ' POS; when none does, it keeps its BinaryResources default.
                    If shaftCurves(idx).POS > plateCurves(lastCurve).POS Then
                        firstShaftNode = idx
                        Exit For
                    End If
                Next
                ' Runs only when the nodes beyond the last plate exceed divisions times a
                ' BinaryResources count. nodesPerStep is that node count divided by divisions and
                ' rounded by CInt, so 160 nodes over 25 divisions give 6.4, which becomes 6.
                If lastShaft - firstShaftNode > divisions * BinaryResources.GetInt(2) Then
                    Dim nodesPerStep As Integer = lastShaft - firstShaftNode
                    nodesPerStep = CInt(nodesPerStep / divisions)
                    ReDim reverseCurve.P(divisions)
                    ReDim reverseCurve.y(divisions)
                    Dim lastBelow As Integer
                    Dim lastBase As Integer
                    ' Every step sums from firstNode to lastShaft, starting from a BinaryResources
                    ' load at one stored settlement, so steps differ only in how many nodes they
                    ' cover. The window widens by nodesPerStep each time. When firstNode falls
                    ' before firstShaftNode, the arrays are cut and the loop stops.
                    For idx = BinaryResources.GetInt(0) To divisions
                        shaftSettlement = BinaryResources.GetDouble(8)
                        lastNode = lastShaft - (idx - BinaryResources.GetInt(0)) * nodesPerStep
                        firstNode = lastNode - nodesPerStep
                        If firstNode < firstShaftNode Then
                            ReDim Preserve reverseCurve.P(idx - BinaryResources.GetInt(0))
                            ReDim Preserve reverseCurve.y(idx - BinaryResources.GetInt(0))
                            Exit For
                        End If
                        pressure = BinaryResources.GetDouble(8)
                        settlement = settlements(BinaryResources.GetInt(0))
                        reverseCurve.P(idx) = IterateShaftSprings_P_NLshaft(pressure, settlement, shaftCurves, shaftSprings, firstNode, lastShaft, shaftSettlement, springsOnly)
                        reverseCurve.y(idx) = shaftSettlement
                    Next
                    ' A lastBelow of -1 marks that no point qualified. The search runs backward
                    ' from the last partial point for the first one whose load and displacement
                    ' are both below baseResponse's point at a BinaryResources index; And
                    ' evaluates both sides.
                    lastBelow = -1
                    For idx = reverseCurve.P.GetUpperBound(BinaryResources.GetInt(1)) To BinaryResources.GetInt(0) Step -1
                        If reverseCurve.P(idx) < baseResponse.P(BinaryResources.GetInt(0)) And reverseCurve.y(idx) < baseResponse.y(BinaryResources.GetInt(0)) Then
                            lastBelow = idx
                            Exit For
                        End If
                    Next
                    ' When a point qualifies, the partial points up to it are kept and every
                    ' baseResponse point is appended after them. The joined arrays are copied back
                    ' into baseResponse with a BinaryResources factor; otherwise baseResponse
                    ' stays as computed.
                    If lastBelow >= BinaryResources.GetInt(0) Then
                        ReDim Preserve reverseCurve.y(lastBelow)
                        ReDim Preserve reverseCurve.P(lastBelow)
                        lastBase = baseResponse.P.GetUpperBound(BinaryResources.GetInt(1))
                        For idx = BinaryResources.GetInt(0) To lastBase
                            lastBelow += BinaryResources.GetInt(0)
                            ReDim Preserve reverseCurve.y(lastBelow)
                            ReDim Preserve reverseCurve.P(lastBelow)
                            reverseCurve.y(lastBelow) = baseResponse.y(idx)
                            reverseCurve.P(lastBelow) = baseResponse.P(idx)
                        Next
                        GeometryHelpers.Array_Copy(reverseCurve.P, baseResponse.P, BinaryResources.GetDouble(3))
                        GeometryHelpers.Array_Copy(reverseCurve.y, baseResponse.y, BinaryResources.GetDouble(3))
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Walks nodes firstNode to lastNode, carrying a running load and displacement that start
        ''' from the arguments. At each node it first adds the segment's shortening under the load
        ''' carried so far, from DX_Spring and the node's stiffness. It then adds the node's
        ''' friction, read by ReturnPatY at the new displacement, to the load. The final
        ''' displacement goes to resultDisplacement and the final load is returned; pressure and
        ''' displacement themselves are left unchanged.
        ''' </summary>
        Public Function IterateShaftSprings_P(ByRef pressure As Double, ByRef displacement As Double, ByRef curves() As MOD_HelicalPileResults.PYresponse, ByRef springs() As Double, ByRef firstNode As Integer, ByRef lastNode As Integer, ByRef resultDisplacement As Double) As Double
            Dim totalPressure As Double = pressure
            Dim pressureStep As Double, displacementStep As Double
            Dim totalDisplacement As Double = displacement
            Dim springDisplacements(lastNode) As Double
            For node As Integer = firstNode To lastNode
                ' Nodes whose stiffness does not exceed the BinaryResources threshold add no
                ' shortening.
                If springs(node) > BinaryResources.GetDouble(8) Then
                    displacementStep = DX_Spring(totalPressure, springs(node))
                    springDisplacements(node) = displacementStep
                    totalDisplacement += displacementStep
                End If
                ' Friction is read only when the curve's y at a BinaryResources index exceeds a
                ' threshold. Because this check follows the shortening step, each node's friction
                ' is read at a displacement that already includes its own segment.
                If curves(node).y(BinaryResources.GetInt(0)) > BinaryResources.GetDouble(8) Then
                    pressureStep = ReturnPatY(curves(node), totalDisplacement)
                    totalPressure += pressureStep
                End If
            Next
            resultDisplacement = totalDisplacement
            Return totalPressure
        End Function

        ''' <summary>
        ''' Makes the same walk as IterateShaftSprings_P, but each node's shortening comes from its
        ''' P-y spring curve through ReturnYatP at the load carried so far. Only curves with more
        ''' points than a BinaryResources count contribute. With springsOnly, friction curves are
        ''' ignored, so the returned load equals the pressure argument and only the displacement
        ''' grows.
        ''' </summary>
        Public Function IterateShaftSprings_P_NLshaft(ByRef pressure As Double, ByRef displacement As Double, ByRef curves() As MOD_HelicalPileResults.PYresponse, ByRef springs As List(Of MOD_HelicalPileResults.PYresponse), ByRef firstNode As Integer, ByRef lastNode As Integer, ByRef resultDisplacement As Double, ByVal springsOnly As Boolean) As Double
            Dim totalPressure As Double = pressure
            Dim pressureStep As Double, displacementStep As Double
            Dim totalDisplacement As Double = displacement
            Dim springDisplacements(lastNode) As Double
            If Not springsOnly Then
                For node As Integer = firstNode To lastNode
                    If springs(node).P.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                        displacementStep = ReturnYatP(springs(node), totalPressure)
                        springDisplacements(node) = displacementStep
                        totalDisplacement += displacementStep
                    End If
                    If curves(node).y(BinaryResources.GetInt(0)) > BinaryResources.GetDouble(8) Then
                        pressureStep = ReturnPatY(curves(node), totalDisplacement)
                        totalPressure += pressureStep
                    End If
                Next
                resultDisplacement = totalDisplacement
            Else
                For node As Integer = firstNode To lastNode
                    If springs(node).P.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                        displacementStep = ReturnYatP(springs(node), totalPressure)
                        springDisplacements(node) = displacementStep
                        totalDisplacement += displacementStep
                    End If
                Next
                resultDisplacement = totalDisplacement
            End If
            Return totalPressure
        End Function

        ''' <summary>
        ''' Averages the soil modulus and shear modulus over the layers of stress-point set
        ''' stageIndex, returning the modulus and writing the shear value into averageG. Each
        ''' layer's modulus comes from SoilModel_ReturnE at that layer's effective vertical stress.
        ''' The shear value is that modulus divided by a BinaryResources factor times (another value
        ''' plus the Poisson ratio). Without stress points, both results are the Double default of
        ''' 0.
        ''' </summary>
        Public Function ReturnAverageE(ByRef stageIndex As Integer, ByRef averageG As Double, ByRef modelFlag As Boolean, ByRef analysis As MOD_HelicalPileResults.HelicalPileResults) As Double
            Dim idx As Integer, lastLayer As Integer
            Dim moduli() As Double, shearModuli() As Double
            Dim sumE As Double, sumG As Double, averageE As Double, meanG As Double
            If analysis.StressPoints IsNot Nothing Then
                lastLayer = analysis.StressPoints(stageIndex).SL.GetUpperBound(BinaryResources.GetInt(1))
                ReDim moduli(lastLayer)
                ReDim shearModuli(lastLayer)
                For idx = BinaryResources.GetInt(1) To lastLayer
                    moduli(idx) = EarthPressure.SoilModel_ReturnE(analysis.StressPoints(stageIndex).SL(idx), analysis.StressPoints(stageIndex).SVeff(idx), modelFlag)
                    shearModuli(idx) = moduli(idx) / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + analysis.StressPoints(stageIndex).SL(idx).PoissonRatio))
                    sumE += moduli(idx)
                    sumG += shearModuli(idx)
                Next
                ' Both sums are divided by lastLayer plus a BinaryResources integer. A zero
                ' divisor would give Infinity or NaN rather than an exception.
                averageE = sumE / (BinaryResources.GetInt(0) + lastLayer)
                meanG = sumG / (BinaryResources.GetInt(0) + lastLayer)
            End If
            averageG = meanG
            Return averageE
        End Function

        ''' <summary>
        ''' Computes the settlement as a BinaryResources coefficient times pressure over modulus,
        ''' times diameter, times (a value minus the Poisson ratio raised to a BinaryResources
        ''' power), times a further factor. A modulus equal to the compared BinaryResources value
        ''' skips the division and returns that value instead. The result is returned as a boxed
        ''' Double inside an Object.
        ''' </summary>
        Public Function CircularFooting_Settlement(ByRef pressure As Double, ByRef modulus As Double, ByRef diameter As Double, ByRef poissonRatio As Double) As Object
            Dim factor As Double = BinaryResources.GetDouble(251)
            Dim settlement As Double
            If modulus <> BinaryResources.GetDouble(8) Then
                settlement = BinaryResources.GetDouble(231) * (pressure / modulus) * diameter * (BinaryResources.GetDouble(9) - Math.Pow(poissonRatio, BinaryResources.GetDouble(11))) * factor
            Else
                settlement = BinaryResources.GetDouble(8)
            End If
            Return settlement
        End Function

        ''' <summary>
        ''' Divides the unit ultimate load, ultimateLoad / width, by a BinaryResources multiple of
        ''' shearModulus. It multiplies that by the ratio of the stress increase to the remaining
        ''' unit capacity, raised to exponent. Example: with ultimateLoad / width = 100 and stress -
        ''' initialStress = 50 the ratio is 1, so the result is 100 over that multiple whatever the
        ''' exponent. As the increase nears the unit ultimate load the ratio grows without bound.
        ''' Past that point the base is negative and Math.Pow returns NaN for a non-integer
        ''' exponent.
        ''' </summary>
        Public Shared Function ExponentialModel_Strain(ByRef shearModulus As Double, ByRef width As Double, ByRef stress As Double, ByRef initialStress As Double, ByRef ultimateLoad As Double, ByRef exponent As Double) As Double
            Return ultimateLoad / width / (BinaryResources.GetDouble(11) * shearModulus) * Math.Pow((stress - initialStress) / (ultimateLoad / width - (stress - initialStress)), exponent)
        End Function

        ''' <summary>
        ''' Returns stress minus the load increase (load - initialLoad), divided by strain. When
        ''' strain does not exceed the BinaryResources threshold, equivalentE is never assigned and
        ''' 0 is returned.
        ''' </summary>
        Public Shared Function ExponentialModel_EquivalentE(ByRef stress As Double, ByRef load As Double, ByRef initialLoad As Double, ByRef strain As Double) As Double
            Dim equivalentE As Double
            If strain > BinaryResources.GetDouble(8) Then
                equivalentE = (stress - (load - initialLoad)) / strain
            End If
            Return equivalentE
        End Function

        ''' <summary>
        ''' Multiplies four factors: the log of influenceRatio, unit shaft stress over a
        ''' BinaryResources multiple of shearModulus, lengthFactor, and a load term raised to
        ''' exponent. modelType 0 uses the ultimate unit stress and load / ultimateLoad, so half the
        ''' ultimate load with exponent 1 gives a term of 0.5. Every other modelType, in either
        ''' remaining branch, uses the current unit stress and load / (ultimateLoad - load), which
        ''' gives Infinity at load = ultimateLoad. An influenceRatio of 0 gives -Infinity and a
        ''' negative one gives NaN.
        ''' </summary>
        Public Function VerticalSoilSpringSettlement(ByRef perimeter As Double, ByRef load As Double, ByRef lengthFactor As Double, ByRef ultimateLoad As Double, ByRef shearModulus As Double, ByRef unitLength As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef influenceRatio As Double, ByRef exponent As Double, ByRef modelType As Integer) As Double
            Dim logRatio As Double = Math.Log(influenceRatio)
            Dim settlement As Double, unitStress As Double
            If modelType = 0 Then
                unitStress = ultimateLoad / (perimeter * unitLength)
                settlement = logRatio * (unitStress / (BinaryResources.GetDouble(11) * shearModulus)) * lengthFactor * Math.Pow(load / ultimateLoad, exponent)
            ElseIf modelType = BinaryResources.GetInt(3) Then
                unitStress = load / (perimeter * unitLength)
                settlement = logRatio * (unitStress / (BinaryResources.GetDouble(11) * shearModulus)) * lengthFactor * Math.Pow(load / (ultimateLoad - load), exponent)
            Else
                unitStress = load / (perimeter * unitLength)
                settlement = logRatio * (unitStress / (BinaryResources.GetDouble(11) * shearModulus)) * lengthFactor * Math.Pow(load / (ultimateLoad - load), exponent)
            End If
            Return settlement
        End Function

        ''' <summary>
        ''' Both arrays are reallocated without Preserve, so earlier values are discarded and each
        ''' holds upper + 1 zeros; an upper of -1 leaves them empty.
        ''' </summary>
        Public Shared Sub ResizePYresponse(ByRef curve As MOD_HelicalPileResults.PYresponse, ByRef upper As Integer)
            ReDim curve.y(upper)
            ReDim curve.P(upper)
        End Sub

        ''' <summary>
        ''' P gets a linear ramp toward ultimate starting at index offset, and a set of small loads
        ''' at fixed low indices. After these come a point combining ultimate with the last ramp
        ''' value, a residual load of residualRatio times ultimate, and ultimate itself at the end.
        ''' y is only sized and stays zero here.
        ''' </summary>
        Public Shared Sub PassPtoPYresponse(ByRef curve As MOD_HelicalPileResults.PYresponse, ByRef ultimate As Double, ByRef steps As Integer, ByRef residualRatio As Double, ByRef insertValue As Boolean, ByRef sequenceValue As Double, Optional ByVal scale As Double = 1.0)
            Dim offset As Integer = BinaryResources.GetInt(23)
            ResizePYresponse(curve, steps + offset + BinaryResources.GetInt(3))
            For idx As Integer = offset To steps + offset - BinaryResources.GetInt(0)
                curve.P(idx) = ultimate * (idx - offset + BinaryResources.GetInt(0)) / (steps + BinaryResources.GetInt(0))
            Next
            ' These fixed-index loads are written after the ramp, so at any shared index they
            ' replace the ramp value. Each one is P(offset) divided by a BinaryResources constant,
            ' and several of those divisors also carry scale raised to different BinaryResources
            ' powers.
            curve.P(BinaryResources.GetInt(0)) = curve.P(offset) / (BinaryResources.GetDouble(2743) * Math.Pow(scale, BinaryResources.GetDouble(43)))
            curve.P(BinaryResources.GetInt(3)) = curve.P(offset) / (BinaryResources.GetDouble(2744) * Math.Pow(scale, BinaryResources.GetDouble(11)))
            curve.P(BinaryResources.GetInt(2)) = curve.P(offset) / (BinaryResources.GetDouble(308) * Math.Pow(scale, BinaryResources.GetDouble(83)))
            curve.P(BinaryResources.GetInt(15)) = curve.P(offset) / (BinaryResources.GetDouble(246) * scale)
            curve.P(BinaryResources.GetInt(16)) = curve.P(offset) / (BinaryResources.GetDouble(320) * scale)
            curve.P(BinaryResources.GetInt(17)) = curve.P(offset) / (BinaryResources.GetDouble(2745) * Math.Pow(scale, BinaryResources.GetDouble(234)))
            curve.P(BinaryResources.GetInt(18)) = curve.P(offset) / (BinaryResources.GetDouble(86) * Math.Pow(scale, BinaryResources.GetDouble(17)))
            curve.P(BinaryResources.GetInt(19)) = curve.P(offset) / BinaryResources.GetDouble(88)
            curve.P(BinaryResources.GetInt(20)) = curve.P(offset) / BinaryResources.GetDouble(87)
            curve.P(BinaryResources.GetInt(21)) = curve.P(offset) / BinaryResources.GetDouble(85)
            curve.P(BinaryResources.GetInt(22)) = curve.P(offset) / BinaryResources.GetDouble(15)
            ' The ramp's end point joins ultimate and the last ramp load through a BinaryResources
            ' factor. The residual load and then ultimate follow it.
            curve.P(steps + offset) = BinaryResources.GetDouble(17) * (ultimate + curve.P(steps + offset - BinaryResources.GetInt(0)))
            curve.P(steps + offset + BinaryResources.GetInt(0)) = residualRatio * ultimate
            curve.P(steps + offset + BinaryResources.GetInt(3)) = ultimate
            ' AndAlso calls Array_InsertSequenceValue only when insertValue is set. y is
            ' reallocated to P's new length, and zeroed, only when that call's result reaches a
            ' BinaryResources threshold.
            If insertValue AndAlso GeometryHelpers.Array_InsertSequenceValue(curve.P, sequenceValue) >= BinaryResources.GetInt(1) Then
                ReDim curve.y(curve.P.GetUpperBound(BinaryResources.GetInt(1)))
            End If
        End Sub

        ''' <summary>
        ''' Reshapes a curve so it softens after its peak. The curve is scaled to pass through
        ''' peakPressure at peakStrain times diameter, cut at that point, and given steps further
        ''' points. Across those points the displacement moves to residualStrain times diameter
        ''' while the load falls by a cosine blend set by softeningRatio. The curve then stays flat
        ''' out to its original last displacement. Nothing changes when the peak load cannot be
        ''' found or does not exceed a BinaryResources threshold.
        ''' </summary>
        Private Sub AdjustPYresponseSoftening(ByRef curve As MOD_HelicalPileResults.PYresponse, ByRef peakPressure As Double, ByRef softeningRatio As Double, ByRef peakStrain As Double, ByRef residualStrain As Double, ByRef diameter As Double, ByRef steps As Integer)
            Dim currentPeak As Double
            Dim peakDisplacement As Double = peakStrain * diameter
            Dim startIndex As Integer
            Dim factor As Double, lastDisplacement As Double
            Dim peakIndex As Integer
            Dim residualDisplacement As Double, shapeExponent As Double
            Dim lastIndex As Integer, pointIndex As Integer
            Dim cosine As Double, ratio As Double
            If GeometryHelpers.Find_VALatX(curve.y, curve.P, peakDisplacement, currentPeak, BinaryResources.GetInt(1)) AndAlso Not (currentPeak <= BinaryResources.GetDouble(8)) Then
                startIndex = GeometryHelpers.Find_StartPointInX(curve.y, peakDisplacement)
                ' The factor is peakPressure over the load currently at the peak displacement (for
                ' example, 50 / 40 = 1.25) and is passed to MultiplyPY.
                factor = peakPressure / currentPeak
                MultiplyPY(curve, factor)
                ' The original last displacement is saved before the arrays are cut, for the flat
                ' tail written at the end.
                lastDisplacement = curve.y(curve.y.GetUpperBound(BinaryResources.GetInt(1)))
                peakIndex = startIndex
                ' peakIndex is startIndex when the peak displacement is already a curve point, and
                ' the next index otherwise. The point at peakIndex is then overwritten with the
                ' exact peak.
                If curve.y(startIndex) = peakDisplacement Then
                    peakIndex = startIndex
                Else
                    peakIndex = startIndex + BinaryResources.GetInt(0)
                End If
                ReDim Preserve curve.P(peakIndex)
                Dim stepIndex As Integer
                ReDim Preserve curve.y(peakIndex)
                curve.P(peakIndex) = peakPressure
                curve.y(peakIndex) = peakDisplacement
                residualDisplacement = residualStrain * diameter
                shapeExponent = BinaryResources.GetDouble(9)
                lastIndex = peakIndex + steps
                ' The arrays grow to hold the softening points plus the two tail points.
                ReDim Preserve curve.P(lastIndex + BinaryResources.GetInt(0))
                ReDim Preserve curve.y(lastIndex + BinaryResources.GetInt(0))
                For stepIndex = BinaryResources.GetInt(0) To steps
                    pointIndex = startIndex + stepIndex
                    ' ratio reaches 1 at the last step, where the displacement equals the residual
                    ' displacement because 1 raised to any power is 1. In the load, the two
                    ' softeningRatio terms cancel whenever the cosine is 1, as it is at angle 0.
                    Dim angle As Double = BinaryResources.GetDouble(10) * stepIndex / steps
                    ratio = stepIndex / steps
                    cosine = Math.Cos(angle)
                    curve.y(pointIndex) = peakDisplacement + (residualDisplacement - peakDisplacement) * Math.Pow(ratio, shapeExponent + ratio)
                    curve.P(pointIndex) = peakPressure * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * softeningRatio + BinaryResources.GetDouble(17) * softeningRatio * cosine)
                Next
                ' The last two points repeat the final softened load. One sits at a
                ' BinaryResources factor times (residual plus original last displacement), the
                ' other at the original last displacement, so ReturnPatY stays flat beyond the
                ' residual.
                curve.y(lastIndex) = BinaryResources.GetDouble(17) * (residualDisplacement + lastDisplacement)
                curve.P(lastIndex) = curve.P(lastIndex - BinaryResources.GetInt(0))
                curve.y(lastIndex + BinaryResources.GetInt(0)) = lastDisplacement
                curve.P(lastIndex + BinaryResources.GetInt(0)) = curve.P(lastIndex - BinaryResources.GetInt(0))
            End If
        End Sub

        ''' <summary>
        ''' Reads the load at a displacement through Find_VALatX. Beyond the curve's last
        ''' displacement it returns the last load, which assumes the last y is the largest.
        ''' </summary>
        Public Shared Function ReturnPatY(ByRef curve As MOD_HelicalPileResults.PYresponse, ByRef displacement As Double) As Double
            Dim pressure As Double
            Dim maxDisplacement As Double = curve.y(curve.y.GetUpperBound(BinaryResources.GetInt(1)))
            If displacement <= maxDisplacement Then
                GeometryHelpers.Find_VALatX(curve.y, curve.P, displacement, pressure, BinaryResources.GetInt(1))
            Else
                pressure = curve.P(curve.P.GetUpperBound(BinaryResources.GetInt(1)))
            End If
            Return pressure
        End Function

        ''' <summary>
        ''' Works as the inverse of ReturnPatY: for a load above the last P, it returns the
        ''' displacement stored at P's upper-bound index.
        ''' </summary>
        Public Shared Function ReturnYatP(ByRef curve As MOD_HelicalPileResults.PYresponse, ByRef pressure As Double) As Double
            Dim displacement As Double
            Dim maxPressure As Double = curve.P(curve.P.GetUpperBound(BinaryResources.GetInt(1)))
            If pressure <= maxPressure Then
                GeometryHelpers.Find_VALatX(curve.P, curve.y, pressure, displacement, BinaryResources.GetInt(1))
            Else
                displacement = curve.y(curve.P.GetUpperBound(BinaryResources.GetInt(1)))
            End If
            Return displacement
        End Function

        ''' <summary>
        ''' Multiplies a BinaryResources factor by the segment length, the perimeter and the sum of
        ''' tf_shaft at both nodes; for example, length 2, perimeter 1 and end values 10 and 20 give
        ''' that factor times 60. The length from StressPointDistanceFromNodes is also returned
        ''' through the ByRef length argument.
        ''' </summary>
        Private Function IntegrateStressPointsShaftFriction(ByRef point As MOD_HelicalPileResults.StressPoint, ByRef firstNode As Integer, ByRef secondNode As Integer, ByRef perimeter As Double, ByRef length As Double) As Double
            length = PileAnalysisModule4.StressPointDistanceFromNodes(firstNode, secondNode, point)
            Return BinaryResources.GetDouble(17) * length * perimeter * (point.tf_shaft(firstNode) + point.tf_shaft(secondNode))
        End Function

        ''' <summary>
        ''' Builds the perimeter from the two node diameters and Span, and reduces the result by the
        ''' cosine of the taper angle between those diameters over the length. Equal diameters give
        ''' angle 0 and cosine 1. A zero length makes the Atan argument infinite, or NaN when the
        ''' diameters are also equal, and that value propagates into the result.
        ''' </summary>
        Private Function IntegrateStressPointsCylinderFriction(ByRef point As MOD_HelicalPileResults.StressPoint, ByRef firstNode As Integer, ByRef secondNode As Integer, ByRef length As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            length = PileAnalysisModule4.StressPointDistanceFromNodes(firstNode, secondNode, point)
            Dim perimeter As Double = BinaryResources.GetDouble(12) * (point.D_Cylinder(firstNode) + point.D_Cylinder(secondNode)) * projectInfo.Span
            Dim angle As Double = Math.Atan((point.D_Cylinder(firstNode) - point.D_Cylinder(secondNode)) * projectInfo.Span * BinaryResources.GetDouble(17) / length)
            Return BinaryResources.GetDouble(17) * length * perimeter * (point.tf_cylinder(firstNode) + point.tf_cylinder(secondNode)) * Math.Cos(angle)
        End Function

        'Segmented Pile shaft springs formulation
        'Defines vertical springs applied at each node
        Public Sub SetPYshaftSpringNH(ByRef stage As Integer, ByRef topNode As Integer, ByRef bottomNode As Integer, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef section As SummaryTableBuilder.DesignSection, ByRef steps As Integer, ByRef curve As MOD_HelicalPileResults.PYresponse, ByRef twoWay As Boolean, ByRef cylinder As Boolean, ByRef multiplier As Integer, ByRef pile As MOD_Helical.Helical_Pile, ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef analysis As MOD_HelicalPileResults.HelicalPileResults)
            ' Builds the spring curve of the segment between topNode and bottomNode. The end
            ' perimeters come from the length section containing each node, read late-bound from
            ' CountryLookup.NonHelicalSections and multiplied by Span, and the capacity is
            ' integrated over the segment. A one-way curve is shaped or set to a zero spring, then
            ' optionally multiplied. A two-way curve joins a negated mirror of the one-way curve
            ' to the curve itself.
            Dim ultimate As Double, perimeterTop As Double, perimeterBottom As Double, segmentLength As Double, perimeter As Double, shearModulus As Double, diameterRatio As Double
            Dim exponent As Double = settings.Settlement_Shaft_EXP
            Dim influenceRadius As Double = settings.Settlement_Shaft_RM
            Dim points As Integer = BinaryResources.GetInt(2)
            Dim distance As Double = PileAnalysisModule4.StressPointDistanceFromStart(topNode, analysis.StressPoints(stage))
            Dim sectionNo As Integer, sectionIndex As Integer
            ' Finds the length section whose range contains the node's distance from the start,
            ' reading pile.Li with the loop index offset by a BinaryResources integer. If no
            ' section matches, sectionIndex keeps its previous value, which is 0 on the first
            ' search.
            For sectionNo = BinaryResources.GetInt(0) To pile.Li.Count
                If CBool(pile.Li(sectionNo - BinaryResources.GetInt(0)).isWithIn(distance)) Then
                    sectionIndex = sectionNo - BinaryResources.GetInt(0)
                    Exit For
                End If
            Next
            ' CallByName with CallType.Get reads, at run time, the property named by the decoded
            ' string; a section object without that property raises an exception here.
            perimeterTop = CDbl(CallByName(CountryLookup.NonHelicalSections(pile.Li(sectionIndex).NonHelicalIndex), TextDecoder.Decode("", 62258), CallType.Get) * section.ProjectInfo.Span)
            distance = PileAnalysisModule4.StressPointDistanceFromStart(bottomNode, analysis.StressPoints(stage))
            For sectionNo = BinaryResources.GetInt(0) To pile.Li.Count
                If CBool(pile.Li(sectionNo - BinaryResources.GetInt(0)).isWithIn(distance)) Then
                    sectionIndex = sectionNo - BinaryResources.GetInt(0)
                    Exit For
                End If
            Next
            perimeterBottom = CDbl(CallByName(CountryLookup.NonHelicalSections(pile.Li(sectionIndex).NonHelicalIndex), TextDecoder.Decode("", 62258), CallType.Get) * section.ProjectInfo.Span)
            ' The segment perimeter combines both end perimeters through a BinaryResources factor.
            ' ultimate then receives the capacity, and segmentLength receives the segment length
            ' through the ByRef argument.
            perimeter = BinaryResources.GetDouble(17) * (perimeterTop + perimeterBottom)
            ultimate = IntegrateStressPointsShaftFriction(analysis.StressPoints(stage), topNode, bottomNode, perimeter, segmentLength)
            Dim mirrored As MOD_HelicalPileResults.PYresponse
            ' A zero capacity produces a zero spring through SetPYresponzeZeroSpring instead of a
            ' shaped curve.
            If Not twoWay Then
                If ultimate <> BinaryResources.GetDouble(8) Then
                    PassPtoPYresponse(curve, ultimate, steps, BinaryResources.GetDouble(478), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(9))
                    ' The shear modulus uses bottomNode for both the layer and the effective
                    ' stress, and by precedence it equals (E / a BinaryResources value) times (a
                    ' value plus the Poisson ratio). The plate-diameter argument passed on is a
                    ' BinaryResources value here, not a plate's D as in SetPYshaftSpring.
                    shearModulus = EarthPressure.SoilModel_ReturnE(analysis.StressPoints(stage).SL(bottomNode), analysis.StressPoints(stage).SVeff(bottomNode), BinaryResources.GetInt(0) <> 0) / BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + analysis.StressPoints(stage).SL(bottomNode).PoissonRatio)
                    diameterRatio = perimeterBottom / section.ProjectInfo.Span
                    SetPYresponse_ShaftFriction(curve, shearModulus, perimeter, diameterRatio, points, ultimate, segmentLength, section.ProjectInfo, BinaryResources.GetDouble(455), exponent, influenceRadius, analysis.StressPoints(stage).SL(bottomNode).Model, analysis.StressPoints(stage).SL(bottomNode).UseStrainSoftening, analysis.StressPoints(stage).SL(bottomNode), diameterRatio, settings, pile)
                Else
                    SetPYresponzeZeroSpring(curve, perimeter)
                End If
                ' When multiplier differs from a BinaryResources integer, the one-way curve goes
                ' through MultiplyPY with the multiplier passed twice.
                If multiplier <> BinaryResources.GetInt(0) Then
                    MultiplyPY(curve, multiplier, multiplier)
                End If
            Else
                If ultimate <> BinaryResources.GetDouble(8) Then
                    PassPtoPYresponse(mirrored, ultimate, steps, BinaryResources.GetDouble(478), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(9))
                    shearModulus = EarthPressure.SoilModel_ReturnE(analysis.StressPoints(stage).SL(bottomNode), analysis.StressPoints(stage).SVeff(bottomNode), BinaryResources.GetInt(0) <> 0) / BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + analysis.StressPoints(stage).SL(bottomNode).PoissonRatio)
                    diameterRatio = perimeterBottom / section.ProjectInfo.Span
                    SetPYresponse_ShaftFriction(mirrored, shearModulus, perimeter, diameterRatio, points, ultimate, segmentLength, section.ProjectInfo, pile.MyPlates(BinaryResources.GetInt(1)).D, exponent, influenceRadius, analysis.StressPoints(BinaryResources.GetInt(1)).SL(bottomNode).Model, analysis.StressPoints(stage).SL(bottomNode).UseStrainSoftening, analysis.StressPoints(stage).SL(bottomNode), diameterRatio, settings, pile)
                Else
                    SetPYresponzeZeroSpring(mirrored, perimeter)
                End If
                ' The mirrored points are written in reverse order with both P and y negated, then
                ' written again from a BinaryResources start index. The combined curve thus runs
                ' from the negative end through the start point to the positive end. totalPoints
                ' is a BinaryResources multiple of the mirrored upper bound.
                Dim lastPoint As Integer = mirrored.P.GetUpperBound(BinaryResources.GetInt(1))
                Dim totalPoints As Integer = BinaryResources.GetInt(3) * lastPoint
                Dim position As Integer = -1
                ReDim curve.P(totalPoints)
                ReDim curve.y(totalPoints)
                For idx As Integer = lastPoint To BinaryResources.GetInt(0) Step -1
                    position += BinaryResources.GetInt(0)
                    curve.P(position) = -mirrored.P(idx)
                    curve.y(position) = -mirrored.y(idx)
                Next
                For idx As Integer = BinaryResources.GetInt(1) To lastPoint
                    position += BinaryResources.GetInt(0)
                    curve.P(position) = mirrored.P(idx)
                    curve.y(position) = mirrored.y(idx)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Works like SetPYshaftSpringNH, but the end perimeters come from
        ''' Return_ShaftGroutPerimeterAtPoint, with finConfiguration passed when one is given. With
        ''' cylinder set, the capacity comes from cylinder friction and the perimeter is recomputed
        ''' from the bottom node's cylinder diameter and Span.
        ''' </summary>
        Public Sub SetPYshaftSpring(ByRef stage As Integer, ByRef topNode As Integer, ByRef bottomNode As Integer, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef section As SummaryTableBuilder.DesignSection, ByRef steps As Integer, ByRef curve As MOD_HelicalPileResults.PYresponse, ByRef twoWay As Boolean, ByRef cylinder As Boolean, ByRef multiplier As Integer, ByRef pile As MOD_Helical.Helical_Pile, ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef analysis As MOD_HelicalPileResults.HelicalPileResults, ByVal finConfiguration As PileFinModule.PileFinConfiguration)
            Dim ultimate As Double, perimeterTop As Double, perimeterBottom As Double, segmentLength As Double, perimeter As Double, shearModulus As Double, diameterRatio As Double
            Dim exponent As Double = settings.Settlement_Shaft_EXP
            Dim influenceRadius As Double = settings.Settlement_Shaft_RM
            Dim points As Integer = BinaryResources.GetInt(2)
            If finConfiguration Is Nothing Then
                perimeterTop = Return_ShaftGroutPerimeterAtPoint(analysis.StressPoints(stage), topNode, anchor, section, pile, Nothing)
                perimeterBottom = Return_ShaftGroutPerimeterAtPoint(analysis.StressPoints(stage), bottomNode, anchor, section, pile, Nothing)
            Else
                perimeterTop = Return_ShaftGroutPerimeterAtPoint(analysis.StressPoints(stage), topNode, anchor, section, pile, finConfiguration)
                perimeterBottom = Return_ShaftGroutPerimeterAtPoint(analysis.StressPoints(stage), bottomNode, anchor, section, pile, finConfiguration)
            End If
            perimeter = BinaryResources.GetDouble(17) * (perimeterTop + perimeterBottom)
            Dim cylinderDiameter As Double
            If cylinder Then
                ' The cylinder capacity already includes its own perimeter from both node
                ' diameters. The perimeter set next only affects the spring shaping that follows.
                ultimate = IntegrateStressPointsCylinderFriction(analysis.StressPoints(stage), topNode, bottomNode, segmentLength, section.ProjectInfo)
                cylinderDiameter = analysis.StressPoints(stage).D_Cylinder(bottomNode)
                perimeter = BinaryResources.GetDouble(10) * cylinderDiameter * section.ProjectInfo.Span
            Else
                ultimate = IntegrateStressPointsShaftFriction(analysis.StressPoints(stage), topNode, bottomNode, perimeter, segmentLength)
            End If
            Dim mirrored As MOD_HelicalPileResults.PYresponse
            If Not twoWay Then
                If ultimate <> BinaryResources.GetDouble(8) Then
                    PassPtoPYresponse(curve, ultimate, steps, BinaryResources.GetDouble(478), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(9))
                    ' The shear modulus combines the layer at bottomNode with the effective stress
                    ' at topNode. By precedence it equals (E / a BinaryResources value) times (a
                    ' value plus the Poisson ratio).
                    shearModulus = EarthPressure.SoilModel_ReturnE(analysis.StressPoints(stage).SL(bottomNode), analysis.StressPoints(stage).SVeff(topNode), BinaryResources.GetInt(0) <> 0) / BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + analysis.StressPoints(stage).SL(bottomNode).PoissonRatio)
                    diameterRatio = perimeterBottom / section.ProjectInfo.Span
                    SetPYresponse_ShaftFriction(curve, shearModulus, perimeter, diameterRatio, points, ultimate, segmentLength, section.ProjectInfo, pile.MyPlates(BinaryResources.GetInt(1)).D, exponent, influenceRadius, analysis.StressPoints(BinaryResources.GetInt(1)).SL(bottomNode).Model, analysis.StressPoints(stage).SL(bottomNode).UseStrainSoftening, analysis.StressPoints(stage).SL(bottomNode), diameterRatio, settings, pile)
                Else
                    SetPYresponzeZeroSpring(curve, perimeter)
                End If
                If multiplier <> BinaryResources.GetInt(0) Then
                    MultiplyPY(curve, multiplier, multiplier)
                End If
            Else
                If ultimate <> BinaryResources.GetDouble(8) Then
                    PassPtoPYresponse(mirrored, ultimate, steps, BinaryResources.GetDouble(478), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(9))
                    shearModulus = EarthPressure.SoilModel_ReturnE(analysis.StressPoints(stage).SL(bottomNode), analysis.StressPoints(stage).SVeff(topNode), BinaryResources.GetInt(0) <> 0) / BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + analysis.StressPoints(stage).SL(bottomNode).PoissonRatio)
                    diameterRatio = perimeterBottom / section.ProjectInfo.Span
                    SetPYresponse_ShaftFriction(mirrored, shearModulus, perimeter, diameterRatio, points, ultimate, segmentLength, section.ProjectInfo, pile.MyPlates(BinaryResources.GetInt(1)).D, exponent, influenceRadius, analysis.StressPoints(BinaryResources.GetInt(1)).SL(bottomNode).Model, analysis.StressPoints(stage).SL(bottomNode).UseStrainSoftening, analysis.StressPoints(stage).SL(bottomNode), diameterRatio, settings, pile)
                Else
                    SetPYresponzeZeroSpring(mirrored, perimeter)
                End If
                ' The two-way curve is assembled exactly as in SetPYshaftSpringNH: a reversed,
                ' negated copy of the mirrored points followed by the points themselves.
                Dim lastPoint As Integer = mirrored.P.GetUpperBound(BinaryResources.GetInt(1))
                Dim totalPoints As Integer = BinaryResources.GetInt(3) * lastPoint
                Dim position As Integer = -1
                ReDim curve.P(totalPoints)
                ReDim curve.y(totalPoints)
                For idx As Integer = lastPoint To BinaryResources.GetInt(0) Step -1
                    position += BinaryResources.GetInt(0)
                    curve.P(position) = -mirrored.P(idx)
                    curve.y(position) = -mirrored.y(idx)
                Next
                For idx As Integer = BinaryResources.GetInt(1) To lastPoint
                    position += BinaryResources.GetInt(0)
                    curve.P(position) = mirrored.P(idx)
                    curve.y(position) = mirrored.y(idx)
                Next
            End If
        End Sub

    End Class

End Module
