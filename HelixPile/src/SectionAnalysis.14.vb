' Builds a sequence of section capacity points for a GFRP-reinforced concrete section about a
' neutral-axis direction given by an angle. IterateStrainsGFRP drives the work: it clears slice
' results, computes slice areas and moment arms, caps axial load with PaxialMaxGFRP (or
' ACI_ReturnMaxCompressionGFRP for ACI codes), and finds extreme concrete and bar points through
' LocateExtremeFibersGFRP. It then runs four sweeps of LocateNeutralAxisGFRP, varying either a
' depth value or an eccentricity value, and appends each accepted result to a set of parallel
' arrays held on the instance. The list opens and closes with the axial cap, and separator entries
' are placed between sweeps.
Partial Module SectionAnalysis
    Partial Public Class SectionState
        ''' <summary>
        ''' These parallel arrays are grown together by IterateStrainsGFRP, so one index describes
        ''' one capacity point; any new array that belongs to a point must be resized in every ReDim
        ''' Preserve alongside them.
        ''' </summary>
        Public Slice As classPolygonSlice, Rebars() As RebarPoint, SecondaryRebars() As RebarPoint, Strains() As Double, Capacities() As Double, Depths() As Double, Eccentricities() As Double, Curvatures() As Double, Diameters() As Double, AxialArray() As Double,
            BarMaterials() As SlabDesign.ConcreteCheckResults, Nodes() As sNodeCl, IsActive() As Boolean
        '----GFRP--------------
        Public Sub IterateStrainsGFRP(ByRef angle As Double, ByRef depthStart As Double, ByRef concrete As MaterialRoutines.Material, ByRef laminate As MaterialLibrary.Laminate, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef safetyFlag As Boolean, ByRef section As SectionModule.ConcreteSection, ByRef stressFactor As Double)
            ' LocateExtremeFibersGFRP fills these: the first two receive the concrete extremes,
            ' the two Half nodes receive the reinforcement extremes.
            Dim PbarTopEdge As New sNodeCl, PbarBotEdge As New sNodeCl, PbarTopEdgeHalf As New sNodeCl, PbarBotEdgeHalf As New sNodeCl
            'This subroutine iterates the strains for N.A.
            ResetAllSliceResults()
            CalculateSliceCentroidsAreas()
            'moment arms from x,y axis shall be changed to Neutral Axis from c.o.g.
            PlaceMomentArmsToSlicesAndRebars(PlasticPoint, angle)
            Dim BarX As Boolean, BarY As Boolean
            Dim htopedge As Double, MaxBarStrain As Double
            Dim Paxtest As Double, IPH As Double, PnY As Double, tstrain As Double
            Dim Pmax As Double
            ' Default axial cap; every recorded capacity is clipped to it.
            Paxtest = PaxialMaxGFRP(concrete, laminate, code, section)
            LocateExtremeFibersGFRP(angle, PlasticPoint, PbarTopEdge, PbarBotEdge, PbarTopEdgeHalf, PbarBotEdgeHalf, BarX, BarY, laminate, MaxBarStrain, stressFactor)
            ' htopedge scales the largest bar strain found by the extreme-fibre scan and is the
            ' far end of the eccentricity sweeps.
            htopedge = MaxBarStrain * BinaryResources.GetDouble(43)

            Dim Pn As sNodeCl = Nothing
            Dim PP As New sNodeCl

            Dim nNint As Integer, hbotedge As Double, IE As Double
            ' hbotedge is the near end of the eccentricity sweeps, derived from depthStart.
            hbotedge = depthStart / BinaryResources.GetDouble(92)
            nNint = BinaryResources.GetInt(45)
            ' ACI codes use a different number of interpolation steps for the two fixed-depth
            ' sweeps.
            If code.IsACI Then nNint = BinaryResources.GetInt(41)
            Dim cc As Double, IPW As New sNodeCl
            ' Erasing first matters because every later ReDim Preserve keeps old contents; without
            ' it, points from an earlier call would survive.
            Erase Me.Capacities, Me.Strains, Me.Depths, Me.Eccentricities, Me.Nodes, Me.IsActive, Me.Curvatures
            Dim NoIterationFirstTime As Boolean, j As Integer, i As Integer
            Dim BalancedAdded As Boolean, PointAdded As Boolean
            j = -1 : j += BinaryResources.GetInt(0)
            ' The first entry carries only the axial cap, so the list starts at pure compression.
            ReDim Preserve Me.Strains(j), Me.Capacities(j), Me.Depths(j), Me.Eccentricities(j), Me.Nodes(j), Me.IsActive(j), Me.Curvatures(j)
            Me.Capacities(j) = Paxtest
            Dim fcinc As Double, SafetyFac As Double
            If code.IsACI Then
                fcinc = CountryLookup.Concrete(Me.ConcMatIndex).CompressiveStrength
                ' The Boolean flag is passed as a Double and rebuilt afterwards by comparing
                ' SafetyFac with a stored value.
                SafetyFac = CDbl(safetyFlag)
                Pmax = ACI_ReturnMaxCompressionGFRP(fcinc, SafetyFac, section)
                safetyFlag = (SafetyFac <> BinaryResources.GetDouble(8))
                Paxtest = Pmax
                ' On ACI the cap from ACI_ReturnMaxCompressionGFRP replaces both the clipping
                ' limit and the first entry.
                Me.Capacities(j) = Paxtest
            End If
            For i = BinaryResources.GetInt(1) To nNint
                ' Linear interpolation from hbotedge to htopedge: with hbotedge 0.001, htopedge
                ' 0.01 and nNint 3, i = 1, 2, 3 gives 0.004, 0.007 and 0.01.
                IE = hbotedge + (htopedge - hbotedge) * i / nNint
                ' The pivot on the far side switches from the concrete bottom extreme to the bar
                ' bottom extreme once IE passes the stored threshold.
                If IE <= BinaryResources.GetDouble(8) Then IPW = PbarBotEdge.clone Else IPW = PbarBotEdgeHalf.clone
                ' These are ByRef outputs of LocateNeutralAxisGFRP, so they are reset before each
                ' call to avoid carrying the previous result.
                IPH = BinaryResources.GetDouble(8) : PnY = BinaryResources.GetDouble(8)
                NoIterationFirstTime = BinaryResources.GetInt(1)

                ' Returns a node and fills IPH, PnY, tstrain and NoIterationFirstTime by
                ' reference.
                PP = LocateNeutralAxisGFRP(depthStart, IE, PbarTopEdge, IPW, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, Pn, IPH, PnY, NoIterationFirstTime, code, safetyFlag, tstrain, section, CountryLookup.Concrete(Me.ConcMatIndex), laminate, stressFactor)
                ' Only results on one side of the threshold are kept in the first two sweeps;
                ' others leave no entry.
                If PnY < BinaryResources.GetDouble(8) Then
                    j = j + BinaryResources.GetInt(0)
                    ReDim Preserve Me.Strains(j), Me.Capacities(j), Me.Depths(j), Me.Eccentricities(j), Me.Nodes(j), Me.IsActive(j), Me.Curvatures(j)
                    ' IPH is negated to give the stored capacity, and Math.Min keeps it at or
                    ' below the axial cap.
                    Me.Strains(j) = PnY : Me.Capacities(j) = Math.Min(-IPH, Paxtest)

                    Me.Depths(j) = depthStart : Me.Eccentricities(j) = IE : Me.Curvatures(j) = tstrain
                    ' IsActive and Nodes are set only when the locator reports
                    ' NoIterationFirstTime; otherwise they keep their defaults.
                    If NoIterationFirstTime Then Me.IsActive(j) = BinaryResources.GetInt(0) : Me.Nodes(j) = PP.clone
                End If
            Next
            Dim nSteps As Integer, g1 As Integer, C1 As Double

            C1 = BinaryResources.GetDouble(1842)
            ' CInt rounds the span divided by the step; Math.Abs below keeps the loop count
            ' non-negative if depthStart lies below htopedge.
            nSteps = CInt((depthStart - htopedge) / C1)

            g1 = Math.Abs(nSteps)
            For i = BinaryResources.GetInt(0) To g1
                ' Eccentricity is held at htopedge while depth advances from depthStart by C1 per
                ' step.
                IE = htopedge : cc = depthStart + C1 * i : IPW = PbarBotEdgeHalf.clone

                IPH = BinaryResources.GetDouble(8)
                PnY = BinaryResources.GetDouble(8)
                NoIterationFirstTime = BinaryResources.GetInt(1)
                ' Unlike the first sweep, tstrain is seeded before each call here.
                tstrain = BinaryResources.GetDouble(9)

                PP = LocateNeutralAxisGFRP(cc, IE, PbarTopEdge, IPW, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, Pn, IPH, PnY, NoIterationFirstTime, code, safetyFlag, tstrain, section, CountryLookup.Concrete(Me.ConcMatIndex), laminate, stressFactor)

                If PnY < BinaryResources.GetDouble(8) Then

                    j = j + BinaryResources.GetInt(0)
                    ' After enough steps, a result equal in strain and capacity to the previous
                    ' entry means the sweep has stopped changing: j is rolled back so no duplicate
                    ' is stored and the sweep ends.
                    If i > BinaryResources.GetInt(21) And PnY = Me.Strains(j - BinaryResources.GetInt(0)) And Me.Capacities(j - BinaryResources.GetInt(0)) = -IPH Then
                        'two consecutives iterations didn't change
                        j = j - BinaryResources.GetInt(0)
                        Exit For
                    End If
                    ReDim Preserve Me.Strains(j), Me.Capacities(j), Me.Depths(j), Me.Eccentricities(j), Me.Nodes(j), Me.IsActive(j), Me.Curvatures(j)
                    Me.Strains(j) = PnY : Me.Capacities(j) = Math.Min(-IPH, Paxtest)

                    Me.Depths(j) = cc : Me.Eccentricities(j) = IE : Me.Curvatures(j) = tstrain
                    If NoIterationFirstTime Then Me.IsActive(j) = BinaryResources.GetInt(0) : Me.Nodes(j) = PP.clone
                Else
                    ' The first result on the other side of the threshold ends this sweep; later
                    ' depths are not tried.
                    If PnY >= BinaryResources.GetDouble(8) Then Exit For
                End If
            Next

            j = j + BinaryResources.GetInt(0)
            ' Separator entry that repeats the previous capacity and leaves strain and depth at
            ' defaults.
            ReDim Preserve Me.Strains(j), Me.Capacities(j), Me.Depths(j), Me.Eccentricities(j), Me.IsActive(j), Me.Nodes(j), Me.Curvatures(j)
            Me.Capacities(j) = Me.Capacities(j - BinaryResources.GetInt(0))
            Dim tstrain2 As Double
            tstrain2 = htopedge
            ' The descending sweep starts at htopedge but no higher than the stored limit.
            If tstrain2 > BinaryResources.GetDouble(8) Then tstrain2 = BinaryResources.GetDouble(8)
            For i = BinaryResources.GetInt(0) To Math.Abs(nSteps)
                IE = htopedge
                cc = tstrain2 - BinaryResources.GetDouble(1842) * (i - BinaryResources.GetInt(0))
                ' cc steps downward by C1 from tstrain2 and is clamped to the same limit.
                cc = Math.Min(cc, BinaryResources.GetDouble(8))

                If PointAdded Then
                    ' Skips a step whose depth and eccentricity match the last recorded point.
                    If cc = Me.Depths(j) And IE = Me.Eccentricities(j) Then Continue For
                End If
                ' Stops the sweep once depth falls below depthStart.
                If cc < depthStart Then cc = depthStart : Exit For
                IPW = PbarTopEdgeHalf.clone
                IPH = BinaryResources.GetDouble(8)
                PnY = BinaryResources.GetDouble(8)
                NoIterationFirstTime = BinaryResources.GetInt(1)
                ' Mirror of the second sweep: the concrete bottom extreme and the bar top extreme
                ' are used as pivots.
                PP = LocateNeutralAxisGFRP(cc, IE, PbarBotEdge, IPW, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, Pn, IPH, PnY, NoIterationFirstTime, code, safetyFlag, tstrain, section, CountryLookup.Concrete(Me.ConcMatIndex), laminate, stressFactor)
                ' This sweep and the last keep results on the opposite side of the threshold from
                ' the first two sweeps.
                If PnY > BinaryResources.GetDouble(8) Then
                    'find balanced point to the left

                    If Not BalancedAdded Then
                        j = j + BinaryResources.GetInt(0)
                        ReDim Preserve Me.Strains(j), Me.Capacities(j), Me.Depths(j), Me.Eccentricities(j), Me.IsActive(j), Me.Nodes(j), Me.Curvatures(j)
                        ' Before the first kept point of this sweep, one extra entry holding only
                        ' capacity and curvature is inserted, and BalancedAdded prevents a second
                        ' one.
                        Me.Capacities(j) = -IPH : Me.Curvatures(j) = tstrain : BalancedAdded = BinaryResources.GetInt(0)
                    End If
                    j = j + BinaryResources.GetInt(0)
                    ReDim Preserve Me.Strains(j), Me.Capacities(j), Me.Depths(j), Me.Eccentricities(j), Me.IsActive(j), Me.Nodes(j), Me.Curvatures(j)
                    If NoIterationFirstTime Then Me.IsActive(j) = BinaryResources.GetInt(0) : Me.Nodes(j) = PP.clone

                    Me.Strains(j) = PnY : Me.Capacities(j) = Math.Min(-IPH, Paxtest) : Me.Depths(j) = cc : Me.Eccentricities(j) = IE : Me.Curvatures(j) = tstrain
                    PointAdded = BinaryResources.GetInt(0)
                End If
            Next
            j = j + BinaryResources.GetInt(0)
            ReDim Preserve Me.Strains(j), Me.Capacities(j), Me.Depths(j), Me.Eccentricities(j), Me.IsActive(j), Me.Nodes(j), Me.Curvatures(j)
            ' Second separator, again repeating the previous capacity.
            Me.Capacities(j) = Me.Capacities(j - BinaryResources.GetInt(0))
            For i = BinaryResources.GetInt(1) To nNint
                ' Reverse interpolation from htopedge back to hbotedge at depthStart, mirroring
                ' the first sweep.
                IE = htopedge + (-htopedge + hbotedge) * i / nNint
                If IE <= BinaryResources.GetDouble(8) Then IPW = PbarTopEdge.clone Else IPW = PbarTopEdgeHalf.clone
                IPH = BinaryResources.GetDouble(8)
                PnY = BinaryResources.GetDouble(8)
                NoIterationFirstTime = BinaryResources.GetInt(1)
                PP = LocateNeutralAxisGFRP(depthStart, IE, PbarBotEdge, IPW, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, Pn, IPH, PnY, NoIterationFirstTime, code, safetyFlag, tstrain, section, CountryLookup.Concrete(Me.ConcMatIndex), laminate, stressFactor)
                If PnY > BinaryResources.GetDouble(8) Then
                    j = j + BinaryResources.GetInt(0)
                    ReDim Preserve Me.Strains(j), Me.Capacities(j), Me.Depths(j), Me.Eccentricities(j), Me.IsActive(j), Me.Nodes(j), Me.Curvatures(j)
                    If NoIterationFirstTime Then Me.IsActive(j) = BinaryResources.GetInt(0) : Me.Nodes(j) = PP.clone

                    Me.Strains(j) = PnY : Me.Capacities(j) = Math.Min(-IPH, Paxtest) : Me.Depths(j) = depthStart : Me.Eccentricities(j) = IE : Me.Curvatures(j) = tstrain
                End If
            Next
            j = j + BinaryResources.GetInt(0)
            ReDim Preserve Me.Strains(j), Me.Capacities(j), Me.Depths(j), Me.Eccentricities(j), Me.IsActive(j), Me.Nodes(j), Me.Curvatures(j)
            ' Closing entry so the list ends at the axial cap as it began.
            Me.Capacities(j) = Paxtest

        End Sub
        ''' <summary>
        ''' Concrete extremes come from the first contour of Slice; reinforcement extremes come from
        ''' Rebars; contours of any further slices are also scanned into the bar extreme nodes and
        ''' flags.
        ''' </summary>
        Public Sub LocateExtremeFibersGFRP(ByRef angle As Double, ByRef origin As sNodeCl, ByRef concTop As sNodeCl, ByRef concBot As sNodeCl, ByRef barTop As sNodeCl, ByRef barBot As sNodeCl, ByRef hasTop As Boolean, ByRef hasBot As Boolean,
                                    ByRef laminate As MaterialLibrary.Laminate, ByRef maxStrain As Double, ByVal stressFactor As Double)
            ' Both flags start from a stored value; the scans below can only set them, so a side
            ' with no qualifying point keeps that start value.
            hasTop = BinaryResources.GetInt(1) : hasBot = BinaryResources.GetInt(1)
            Dim top As Boolean, bot As Boolean
            Dim contourNodes As sNodeCl() = Me.Slice.Contours(BinaryResources.GetInt(0)).Nodes.ToArray
            ExtremeNodesFromAxis(contourNodes, origin, angle, concTop, concBot, top, bot)

            If Not IsNothing(Me.Rebars) Then ExtremeReinforcementNodesFromAxisGFRP(Me.Rebars, origin, angle, barTop, barBot, hasTop, hasBot, maxStrain, stressFactor, laminate)
            If Me.Slices.Count > BinaryResources.GetInt(1) Then
                ' Loop bounds come from the resource table, so which slices are scanned depends on
                ' those stored values.
                For c0 = BinaryResources.GetInt(1) To Me.Slices.Count - BinaryResources.GetInt(0)
                    contourNodes = Me.Slices(c0).Contours(BinaryResources.GetInt(0)).Nodes.ToArray
                    ExtremeNodesFromAxis(contourNodes, origin, angle, barTop, barBot, hasTop, hasBot)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Projects each bar onto the line through origin at angle and uses the projection distance
        ''' times the side sign as a signed offset; the smallest offset defines the bottom, the
        ''' largest the top, and maxStrain is the largest strength-over-modulus strain among bars
        ''' that set a new extreme.
        ''' </summary>
        Public Sub ExtremeReinforcementNodesFromAxisGFRP(ByRef bars() As RebarPoint, ByRef origin As sNodeCl, ByRef angle As Double,
                                      ByRef topNode As sNodeCl, ByRef botNode As sNodeCl, ByRef hasTop As Boolean, ByRef hasBot As Boolean, ByRef maxStrain As Double, ByRef stressFactor As Double, ByRef laminate As MaterialLibrary.Laminate)
            ' maxStrain is reset here, so the value passed in is discarded.
            maxStrain = BinaryResources.GetDouble(8)
            Dim ExtremeTop As New sNodeCl, ExtremeBot As New sNodeCl, ProjPoint As New sNodeCl
            ExtremeTop = origin.clone
            ExtremeBot = origin.clone
            Dim ExtremeTopfd As Double, ExtremeBotfd As Double, n1 As Integer,
                mind As Double, TopAbO As Double, PnTemp As New sNodeCl, SupportPoint As New sNodeCl
            ExtremeTopfd = BinaryResources.GetDouble(8)
            ExtremeBotfd = BinaryResources.GetDouble(8)
            'Finding the extreme points located in both sides of line through the neutral axis.
            Dim NetEpsilon As Double
            For c0 = BinaryResources.GetInt(1) To bars.GetUpperBound(BinaryResources.GetInt(1))
                ' Bars whose projection cannot be found are skipped entirely.
                If GeometryHelpers.FindProjectionPointToLine(origin.y, origin.x, angle, bars(c0).X, bars(c0).Y, ProjPoint.x, ProjPoint.y) = True Then
                    SupportPoint.x = bars(c0).X : SupportPoint.y = bars(c0).Y : mind = DistanceBetweenNodes(ProjPoint, SupportPoint)
                    PnTemp.x = bars(c0).X : PnTemp.y = bars(c0).Y : n1 = NodePositionFromLine(PnTemp, origin, angle)
                    ' ExtremeTopfd actually tracks the smallest signed offset: offsets -0.2, 0.3,
                    ' -0.5 move it to -0.2 then -0.5 and move ExtremeBotfd to 0.3, provided each
                    ' beats the start value; ties with the running minimum also replace it.
                    If mind * n1 <= ExtremeTopfd Then
                        ExtremeBot = ProjPoint.clone : ExtremeTopfd = mind * n1 : hasBot = BinaryResources.GetInt(0)
                        NetEpsilon = (laminate.GetFy(bars(c0).NodeMaterial.Diameter) * stressFactor)
                        ' Strain is the bar-size strength times stressFactor divided by the
                        ' laminate modulus, e.g. 600 × 0.5 / 50000 = 0.006.
                        maxStrain = Math.Max(maxStrain, NetEpsilon / laminate.ElasticModulus)
                    End If
                    If mind * n1 > ExtremeBotfd Then
                        ExtremeTop = ProjPoint.clone : ExtremeBotfd = mind * n1 : hasTop = BinaryResources.GetInt(0)
                        NetEpsilon = (laminate.GetFy(bars(c0).NodeMaterial.Diameter) * stressFactor)
                        maxStrain = Math.Max(maxStrain, NetEpsilon / laminate.ElasticModulus)
                    End If
                End If
            Next
            ' The top node is cloned for its other properties, then repositioned from origin along
            ' angle plus two stored offsets at the absolute largest offset.
            If hasTop Then topNode = ExtremeTop.clone : TopAbO = angle + BinaryResources.GetDouble(12) + BinaryResources.GetDouble(10) : topNode.x = origin.x + Math.Abs(ExtremeBotfd) * Math.Cos(TopAbO) : topNode.y = origin.y + Math.Abs(ExtremeBotfd) * Math.Sin(TopAbO)
            ' The bottom node is placed along angle plus one stored offset at the absolute
            ' smallest offset.
            If hasBot Then botNode = ExtremeBot.clone : TopAbO = angle + BinaryResources.GetDouble(12) : botNode.x = origin.x + Math.Abs(ExtremeTopfd) * Math.Cos(TopAbO) : botNode.y = origin.y + Math.Abs(ExtremeTopfd) * Math.Sin(TopAbO)
        End Sub
        ''' <summary>
        ''' Axial cap: the first-contour area minus bar area at fc/gConc, plus a bar-area term,
        ''' scaled by the general ac factor, plus A·Fy·ac for each steel beam counted.
        ''' </summary>
        Public Function PaxialMaxGFRP(ByRef concrete As MaterialRoutines.Material, ByRef laminate As MaterialLibrary.Laminate, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef section As SectionModule.ConcreteSection) As Double
            Dim A2 As Double, Ast As Double, Sfv As Double
            Dim Ey As Double

            A2 = Me.Slice.Contours(BinaryResources.GetInt(0)).area : Ey = (concrete.CompressiveStrength / code.gConc) : Dim S As Double, SS As Double
            If Not IsNothing(Me.Rebars) Then
                ' Ast sums the area of every bar from the starting index; the same total is
                ' removed from the concrete area below.
                For ij = BinaryResources.GetInt(1) To Me.Rebars.GetUpperBound(BinaryResources.GetInt(1))
                    Ast = Ast + Me.Rebars(ij).NodeMaterial.SteelArea
                Next
            End If
            If section.HasSteelBeams Then
                If section.SteelBeams IsNot Nothing Then
                    ' Beams are summed only when the flag is set, the list exists and its count
                    ' exceeds the stored threshold.
                    If section.SteelBeams.Count > BinaryResources.GetInt(1) Then
                        For ij = BinaryResources.GetInt(1) To section.SteelBeams.Count - BinaryResources.GetInt(0)
                            S = section.SteelBeams(ij).SteelSection.A * section.SteelBeams(ij).SteelSection.Fy * CountryLookup.GeneralInfo().ac
                            SS = SS + S
                        Next
                    End If
                End If
            End If
            PaxialMaxGFRP = ((A2 - Ast) * Ey + Ast * Sfv) * CountryLookup.GeneralInfo().ac + SS
        End Function
        ''' <summary>
        ''' ACI compression cap: alfa·Fc over the net concrete area plus a bar term plus the beam
        ''' term A0, all scaled by BetaFiac and the general ac factor.
        ''' </summary>
        Public Function ACI_ReturnMaxCompressionGFRP(ByRef Fc As Double, ByRef SafetyFac As Double, ByRef section As SectionModule.ConcreteSection) As Double
            Dim As0 As Double, Ast As Double, A0 As Double, alfa As Double, BetaFiac As Double
            As0 = Me.Slice.Contours(BinaryResources.GetInt(0)).calcArea
            If Not IsNothing(Me.Rebars) Then
                For c0 = BinaryResources.GetInt(1) To Me.Rebars.GetUpperBound(BinaryResources.GetInt(1))
                    Ast = Ast + Me.Rebars(c0).NodeMaterial.SteelArea
                Next
            End If
            ' Each slice index is used to read section.SteelBeams, so SteelBeams must hold at
            ' least as many entries as Slices.
            If Me.Slices.Count > BinaryResources.GetInt(1) Then
                For c0 = BinaryResources.GetInt(1) To Me.Slices.Count - BinaryResources.GetInt(0)
                    If Not section.SteelBeams(c0).IsInterior Then
                        A0 = A0 + section.SteelBeams(c0).SteelSection.Fy * section.SteelBeams(c0).SteelSection.A
                    Else
                        ' Interior beams contribute (Fy − Fc)·A rather than Fy·A: with Fy 350, Fc
                        ' 40 and A 1000 that is 310000 instead of 350000.
                        A0 = A0 + (section.SteelBeams(c0).SteelSection.Fy - Fc) * section.SteelBeams(c0).SteelSection.A
                    End If
                Next
            End If
            BetaFiac = BinaryResources.GetDouble(58)
            ' BetaFiac switches to another stored factor when SafetyFac matches a stored value.
            If SafetyFac = BinaryResources.GetDouble(3) Then
                BetaFiac = BinaryResources.GetDouble(234)
            End If
            alfa = BinaryResources.GetDouble(251)

            ACI_ReturnMaxCompressionGFRP = BetaFiac * (alfa * Fc * (As0 - Ast) + BinaryResources.GetDouble(8) * Ast + A0) * CountryLookup.GeneralInfo().ac
        End Function
    End Class
End Module
