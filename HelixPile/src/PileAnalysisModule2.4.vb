Partial Module PileAnalysisModule2
    Partial Public Class PileModel
        ''' <summary>
        ''' Builds one Steel01 and two concPopovic materials, then a concreteCirc section from entry
        ''' b of NonHelicalSections, optionally with steel profiles. Ids are 719 plus the list
        ''' count, so on an empty list they are 720, 721 and 722.
        ''' </summary>
        Public Sub ConcreteOctaSectionNH(a As Object, b As Object)
            Dim Lc As Double
            ' xPow4 scales J, xPow2 scales the bar spacing, and lengthFactor (x) scales radius,
            ' ring diameter and profile dimensions.
            Dim xPow4 As Double = (CountryLookup.GeneralInfo.x) ^ (4)
            Dim xPow2 As Double = CountryLookup.GeneralInfo.x ^ 2
            Dim lengthFactor As Double = CountryLookup.GeneralInfo.x
            ' For the SI, English and Ton_m systems Lc = 1000000 / x^2, e.g. 1000000 at x = 1 and
            ' 10000 at x = 10; otherwise it is GeneralInfo s. Ls takes the same value and scales
            ' the strengths.
            If CountryLookup.GeneralInfo.UnitSystem = eUnitSystem.SI Or CountryLookup.GeneralInfo.UnitSystem = eUnitSystem.English Or CountryLookup.GeneralInfo.UnitSystem = eUnitSystem.Ton_m Then
                Lc = 1000000 / CountryLookup.GeneralInfo.x ^ 2
            Else
                Lc = CountryLookup.GeneralInfo.s
            End If
            Dim Ls As Double = Lc
            Dim radius As Single = CountryLookup.NonHelicalSections(b).R
            Dim concreteMaterial As Integer = CountryLookup.NonHelicalSections(b).Material
            Dim rebarMaterial As Integer = CountryLookup.NonHelicalSections(b).ReinforcingM
            Dim spacing As Single = CountryLookup.NonHelicalSections(b).Sr
            Dim cover As Single = CountryLookup.NonHelicalSections(b).Cover
            Dim ringDiameter As Single = CountryLookup.NonHelicalSections(b).RingDiameter

            Me._materials.Add(New steel01)
            Me._materials(Me._materials.Count - 1).id = 719 + Me._materials.Count
            Me._materials(Me._materials.Count - 1).inputsteel(CountryLookup.RebarSteel(rebarMaterial).Fc * Ls, CountryLookup.RebarSteel(rebarMaterial).E * Lc)
            Me._materials.Add(New concPopovic)
            Me._materials(Me._materials.Count - 1).id = 719 + Me._materials.Count
            ' Both concrete materials receive -19000 as the second argument, where the circular
            ' routines in the sibling partial pass 750.
            Me._materials(Me._materials.Count - 1).inputconcrete(CountryLookup.Concrete(concreteMaterial).Fc * Ls, -19000, CountryLookup.Concrete(concreteMaterial).E * Lc)
            Me._materials.Add(New concPopovic)
            Me._materials(Me._materials.Count - 1).id = 719 + Me._materials.Count
            Me._materials(Me._materials.Count - 1).inputconcrete(CountryLookup.Concrete(concreteMaterial).Fc * Ls, -19000, CountryLookup.Concrete(concreteMaterial).E * Lc)

            Me._sections.Add(New concreteCirc)
            ' Ids go second concrete (Count - 1), first concrete (Count - 2), steel (Count - 3).
            ' Radius and ring diameter are scaled by x, spacing by x^2, and cover is passed
            ' unscaled.
            Me._sections(Me._sections.Count - 1).inputConcreteCircular(Me._materials(Me._materials.Count - 1).id, Me._materials(Me._materials.Count - 2).id, Me._materials(Me._materials.Count - 3).id, radius * lengthFactor, ringDiameter * lengthFactor, cover, spacing * xPow2, CountryLookup.Concrete(concreteMaterial).E * Lc)

            ' Each Rebars entry adds a Steel01 material and attaches a shape to the last section.
            ' Type 0 is an I-beam, 1 a pipe and 2 a hollow shape with D on both sides; other types
            ' attach nothing.
            If CountryLookup.NonHelicalSections(b).UseRebarsection Then
                For rebarNo As Integer = 1 To CInt(CountryLookup.NonHelicalSections(b).Rebars.Count)
                    Dim rebar As SteelBeamXml.SteelBeamSection = CountryLookup.NonHelicalSections(b).Rebars(rebarNo - 1).Rebarsection
                    Me._materials.Add(New steel01)
                    Me._materials(Me._materials.Count - 1).id = 719 + Me._materials.Count
                    Me._materials(Me._materials.Count - 1).inputsteel(rebar.Fy * Ls, rebar.E * Lc)
                    If rebar.Type = 0 Then
                        Me._sections(Me._sections.Count - 1).InputIbeam(Me._materials(Me._materials.Count - 1).id, rebar.bf * lengthFactor, rebar.D * lengthFactor, rebar.tw * lengthFactor, rebar.tf * lengthFactor, rebar.E * Lc, rebar.J * xPow4)
                    ElseIf rebar.Type = 1 Then
                        Me._sections(Me._sections.Count - 1).InputPipe(Me._materials(Me._materials.Count - 1).id, rebar.D * lengthFactor, rebar.tP * lengthFactor, rebar.E * Lc)
                    ElseIf rebar.Type = 2 Then
                        Me._sections(Me._sections.Count - 1).InputHS(Me._materials(Me._materials.Count - 1).id, rebar.D * lengthFactor, rebar.D * lengthFactor, rebar.tP * lengthFactor, rebar.E * Lc)
                    End If

                Next

            End If
        End Sub
        ''' <summary>
        ''' Appends one NodeLoad to PointLoads built from column b of load group a, placed at the
        ''' group's X, Y and Z.
        ''' </summary>
        Public Sub addPointLoads(ByRef a As Loads.LoadGroup, b As Integer)
            'This subroutine assigns the loads from each structure and 
            'associates them with the loads for each pile
            PointLoads.Add(New NodeLoad)
            ' The secondary value replaces the primary when its absolute value exceeds the signed
            ' primary. Primary 10 with secondary -15 gives -15; primary -20 with secondary 5 gives
            ' 5.
            Dim Px As Double = CDbl(a.HorizontalXPrimary(b))
            If Math.Abs(CDbl(a.HorizontalXSecondary(b))) > Px Then
                Px = CDbl(a.HorizontalXSecondary(b))
            End If
            Dim Py As Double = CDbl(a.HorizontalYPrimary(b))
            If Math.Abs(CDbl(a.HorizontalYSecondary(b))) > Py Then
                Py = CDbl(a.HorizontalYSecondary(b))
            End If
            PointLoads(PointLoads.Count - 1).ForceX = Px
            PointLoads(PointLoads.Count - 1).ForceY = Py
            ' Axial force and both moments are stored negated. MomentResults feeds MomentYY and
            ' ExtraResultsH feeds MomentXX.
            PointLoads(PointLoads.Count - 1).ForceZ = -CDbl(a.AxialPrimary(b))
            PointLoads(PointLoads.Count - 1).MomentYY = -CDbl(a.MomentResults(b))
            PointLoads(PointLoads.Count - 1).MomentXX = -CDbl(a.ExtraResultsH(b))
            PointLoads(PointLoads.Count - 1).CoordX = a.X
            PointLoads(PointLoads.Count - 1).CoordZ = a.Z
            PointLoads(PointLoads.Count - 1).CoordY = a.Y
        End Sub
        ''' <summary>
        ''' Stores the three arguments in _computedFlag, Depth and ReferenceRatio.
        ''' </summary>
        Public Sub addPrestress(ByRef a As Boolean, ByRef b As Double, ByRef c As Double)
            _computedFlag = a
            Depth = b
            ReferenceRatio = c
        End Sub
        ''' <summary>
        ''' Adds an ImposedLoads entry only for loads flagged isDynamicExcitation, each keyed by its
        ''' excitationMultiplierId and read at column b. If MyLoads is Nothing, nothing is added.
        ''' </summary>
        Public Sub addPointDynamicLoads(ByRef a As Loads.LoadGroup, b As Integer)
            If Not IsNothing(a.MyLoads) Then
                For p = 0 To a.MyLoads.Count - 1
                    If a.MyLoads(p).isDynamicExcitation Then
                        ImposedLoads.Add(New NodeLoad)
                        ImposedLoads(ImposedLoads.Count - 1).NodeId = a.MyLoads(p).excitationMultiplierId
                        ImposedLoads(ImposedLoads.Count - 1).ForceX = a.MyLoads(p).FX(b)
                        ImposedLoads(ImposedLoads.Count - 1).ForceY = a.MyLoads(p).FY(b)
                        ' FZ, Mx and My are negated, and Mx goes to MomentYY while My goes to
                        ' MomentXX, matching the sign and axis swap in addPointLoads.
                        ImposedLoads(ImposedLoads.Count - 1).ForceZ = -a.MyLoads(p).FZ(b)
                        ImposedLoads(ImposedLoads.Count - 1).MomentYY = -a.MyLoads(p).Mx(b)
                        ImposedLoads(ImposedLoads.Count - 1).MomentXX = -a.MyLoads(p).My(b)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Adds a trapezoidload for each segment of a that applies at stage b. A Nothing calculator
        ''' adds nothing.
        ''' </summary>
        Public Sub addTrapezoidLoads(ByRef a As SummaryTableBuilder.LoadCalculator, ByRef b As Integer)

            If Not IsNothing(a) Then
                For p = 0 To a.Segments.Count - 1
                    ' Segments marked the same for all stages always read stage 0; other segments
                    ' are used only when active at stage b and then read stage b.
                    If a.Segments(p).IsSameAllStages Then
                        ' Segments whose start equals their end (Li = Lf) have zero length and are
                        ' skipped. Constructor arguments go Qxs, Qxf, Qzs, Qzf, Li, Lf, Qys, Qyf.
                        If a.StageSegments(p).Li(0) <> a.StageSegments(p).Lf(0) Then
                            _trapezoidLoads.Add(New trapezoidload(a.StageSegments(p).Qxs(0), a.StageSegments(p).Qxf(0), a.StageSegments(p).Qzs(0), a.StageSegments(p).Qzf(0), a.StageSegments(p).Li(0), a.StageSegments(p).Lf(0), a.StageSegments(p).Qys(0), a.StageSegments(p).Qyf(0)))
                        End If
                    ElseIf a.Segments(p).IsActive(b) Then
                        If a.StageSegments(p).Li(b) <> a.StageSegments(p).Lf(b) Then
                            _trapezoidLoads.Add(New trapezoidload(a.StageSegments(p).Qxs(b), a.StageSegments(p).Qxf(b), a.StageSegments(p).Qzs(b), a.StageSegments(p).Qzf(b), a.StageSegments(p).Li(b), a.StageSegments(p).Lf(b), a.StageSegments(p).Qys(b), a.StageSegments(p).Qyf(b)))
                        End If
                    End If
                Next
            End If
        End Sub

        Public Sub addmesh()

        End Sub
        ''' <summary>
        ''' Passes four local indexes, all starting at 0, by reference to ParseMeshPilegroup;
        ''' whatever it writes to them is dropped on return.
        ''' </summary>
        Sub ParseMeshsingle3D(ByRef a As MOD_HelicalPileResults.StressPoint, b As Integer, ByRef c As MOD_Helical.HelicPlateResults, ByRef d As MOD_Helical.HelicPlateResults(), ByRef e As Boolean)
            Dim index1, index2, index3, index4 As Integer
            ParseMeshPilegroup(index1, index2, index3, index4, a, b, c, d, e)
        End Sub
        ''' <summary>
        ''' Builds the p-y soil model matching layer b's PYmodel and returns it late-bound. Every
        ''' branch sets UnderWater to True and SurfaceDepth to GroundLevel.
        ''' </summary>
        Public Function getSPTlayer(ByRef a As Single, b As EarthPressure.SoilLayer2, c As Single)
            Dim newSpt As Object
            ' Strength inputs are multiplied by w, unit weights by v and kReese by ad.
            Dim useNW = CountryLookup.GeneralInfo.w
            Dim userLb = CountryLookup.GeneralInfo.v
            Dim userIn = CountryLookup.GeneralInfo.ad
            Select Case b.PYmodel
                Case SoilPYmodelTypeEnum.SandAPI
                    Dim dss As New SandAPI
                    dss.UnderWater = True
                    ' Top is c + GroundLevel and bottom is c - 2|c| + GroundLevel. For c = 3 that
                    ' gives GroundLevel + 3 and GroundLevel - 3; for c = -3 it gives GroundLevel -
                    ' 3 and GroundLevel - 9.
                    dss.inputSandAPI(Me.MaxVtopShear, c + Me.GroundLevel, c - 2 * Math.Abs(c) + Me.GroundLevel, b.FrictionAngle, a, b.UnitWeightTotal * userLb, Me.PrimaryResults.IsCyclicLoading, b.kReese * userIn)
                    dss.SurfaceDepth = Me.GroundLevel
                    newSpt = dss
                Case SoilPYmodelTypeEnum.ClayMatlock
                    Dim dss As New ClayMatlock
                    dss.UnderWater = True
                    dss.inputClayMatlock(Me.MaxVtopShear, c + Me.GroundLevel, c - 2 * Math.Abs(c) + Me.GroundLevel, b.UndrainedShearStrength * useNW, a, b.UnitWeightTotal * userLb, 2, b.e50, Me.PrimaryResults.IsCyclicLoading)
                    dss.SurfaceDepth = Me.GroundLevel
                    newSpt = dss
                Case SoilPYmodelTypeEnum.SandReese
                    Dim dss As New SandReese
                    dss.UnderWater = True
                    dss.inputSandReese(Me.MaxVtopShear, c + Me.GroundLevel, c - 2 * Math.Abs(c) + Me.GroundLevel, b.FrictionAngle, a, b.UnitWeightTotal * userLb, Me.PrimaryResults.IsCyclicLoading, b.kReese * userIn)
                    dss.SurfaceDepth = Me.GroundLevel
                    newSpt = dss
                Case SoilPYmodelTypeEnum.SiltReese
                    Dim dss As New siltReese
                    dss.UnderWater = True
                    dss.inputSiltReese(Me.MaxVtopShear, c + Me.GroundLevel, c - 2 * Math.Abs(c) + Me.GroundLevel, b.FrictionAngle, b.Cohesion * useNW, a, b.UnitWeightTotal * userLb, Me.PrimaryResults.IsCyclicLoading, b.kReese * userIn)
                    dss.SurfaceDepth = Me.GroundLevel
                    newSpt = dss
                Case SoilPYmodelTypeEnum.WeakRockReese
                    Dim dss As New weakRockReese
                    dss.UnderWater = True
                    ' Weak rock takes RockQu and ElasticModulus unscaled, plus the constants 1 and
                    ' 10000.
                    dss.inputweakRockReese(Me.MaxVtopShear, c + Me.GroundLevel, c - 2 * Math.Abs(c) + Me.GroundLevel, b.RockQu, a, b.UnitWeightTotal * userLb, b.ElasticModulus, 1, 10000)
                    dss.SurfaceDepth = Me.GroundLevel
                    newSpt = dss
                Case SoilPYmodelTypeEnum.StiffClayReeseW
                    Dim dss As New StiffClayReeseW
                    dss.UnderWater = True
                    dss.inputStiffClayW(Me.MaxVtopShear, c + Me.GroundLevel, c - 2 * Math.Abs(c) + Me.GroundLevel, b.UndrainedShearStrength * useNW, a, b.UnitWeightTotal * userLb, b.e50, Me.PrimaryResults.IsCyclicLoading)
                    dss.SurfaceDepth = Me.GroundLevel
                    newSpt = dss
                Case SoilPYmodelTypeEnum.StiffClayReeseNW
                    Dim dss As New StiffClayReeseNW
                    dss.UnderWater = True
                    dss.inputStiffClayNW(Me.MaxVtopShear, c + Me.GroundLevel, c - 2 * Math.Abs(c) + Me.GroundLevel, b.UndrainedShearStrength * useNW, a, b.UnitWeightTotal * userLb, 10000, b.e50, Me.PrimaryResults.IsCyclicLoading, Me.PrimaryResults.NoCycles)
                    dss.SurfaceDepth = Me.GroundLevel
                    newSpt = dss
            End Select
            ' A PYmodel value outside the seven cases leaves newSpt unset, so Nothing is returned.
            Return newSpt
        End Function
        ''' <summary>
        ''' Empties the node, fixed-node, element and secondary-item lists so a new mesh can be
        ''' built from scratch.
        ''' </summary>
        Public Sub clearMesh()
            Me.Nodes.Clear()
            Me.FixedNodes.Clear()
            Me.Elements.Clear()
            Me.SecondaryItems.Clear()
        End Sub
        ''' <summary>
        ''' True when (a, b) lies at least 0.01 inside the circle of DiaTop * x / 2 around (CenterX,
        ''' BaselineValue), using the first layer section. With radius 0.3, a point 0.285 away gives
        ''' 0.015 and True; one 0.295 away gives 0.005 and False.
        ''' </summary>
        Public Function WithinPerimeterTop(ByRef a As Double, ByRef b As Double)
            Return ((CountryLookup.NonHelicalSections(_layerSections(0).NonHelicalIndex).DiaTop * CountryLookup.GeneralInfo().x / 2 - Math.Sqrt((a - Me.CenterX) ^ 2 + (b - Me.BaselineValue) ^ 2)) >= 0.01)
        End Function
        ''' <summary>
        ''' Returns 25 points for i = 0 to 24 at 15-degree steps on the top-diameter circle. The
        ''' last point repeats the first, closing the ring.
        ''' </summary>
        Public Function getPerimeterSegments() As List(Of meshNodePY)
            Dim segments As New List(Of meshNodePY)
            Dim radius As Double = CountryLookup.NonHelicalSections(_layerSections(0).NonHelicalIndex).DiaTop * CountryLookup.GeneralInfo().x / 2
            For i = 0 To 24
                segments.Add(New meshNodePY(0, Me.CenterX + radius * Math.Cos(i / 24 * 2 * Math.PI), Me.BaselineValue + radius * Math.Sin(i / 24 * 2 * Math.PI), 0))
            Next
            Return segments
        End Function
        ''' <summary>
        ''' For each layer section from index 1, adds a centre point at (b, c) and four quadrant
        ''' points at radius R * x / 2, then joins them with four quarter arcs. Radii already
        ''' recorded in sizeList are not drawn again.
        ''' </summary>
        Public Sub AddSectionMesh(ByRef a As meshGMSH, ByRef b As Double, ByRef c As Double, ByRef d As Double)
            Dim sizeList As New List(Of Double)
            For L = 1 To _layerSections.Count - 1
                Dim Rsize As Double = CountryLookup.NonHelicalSections(_layerSections(L).NonHelicalIndex).R * CountryLookup.GeneralInfo.x / 2
                Dim sizeExists = False
                For i = 1 To sizeList.Count - 1
                    If sizeList(i) = Rsize Then
                        sizeExists = True
                    End If
                Next
                If sizeExists = False Then
                    ' Element size is the smaller of d and half the radius; e.g. R = 0.6 and x = 1
                    ' give a radius of 0.3 and a size of min(d, 0.15).
                    Dim elemDivision = Math.Min(d, Rsize / 2)
                    Dim p1 As Double = a.CheckIfExistingElseNewPoint(b, c, elemDivision, True)
                    Dim p2 As Double = a.CheckIfExistingElseNewPoint(b + Rsize, c, elemDivision, True)
                    Dim p3 As Double = a.CheckIfExistingElseNewPoint(b, c - Rsize, elemDivision, True)
                    Dim p4 As Double = a.CheckIfExistingElseNewPoint(b - Rsize, c, elemDivision, True)
                    Dim p5 As Double = a.CheckIfExistingElseNewPoint(b, c + Rsize, elemDivision, True)
                    a.addSoleNode(p1)
                    ' Each arc is stored as start point, centre point, end point, running east to
                    ' south to west to north and back to east.
                    a.arcsegments.Add(New meshArcSegment(a.points(CInt(p2)), a.points(CInt(p1)), a.points(CInt(p3))))
                    a.arcsegments.Add(New meshArcSegment(a.points(CInt(p3)), a.points(CInt(p1)), a.points(CInt(p4))))
                    a.arcsegments.Add(New meshArcSegment(a.points(CInt(p4)), a.points(CInt(p1)), a.points(CInt(p5))))
                    a.arcsegments.Add(New meshArcSegment(a.points(CInt(p5)), a.points(CInt(p1)), a.points(CInt(p2))))
                    sizeList.Add(Rsize)
                End If
            Next

        End Sub
        ''' <summary>
        ''' For each layer section, collects the ids of active arcs whose first and third nodes lie
        ''' on that layer's radius around (b, c), and adds one MeshFieldedge for them.
        ''' </summary>
        Public Sub addMeshField(ByRef a As meshGMSH, ByRef b As Double, ByRef c As Double, ByRef d As Double, Optional ByRef e As Double = 0.0)
            For L = 0 To _layerSections.Count - 1
                Dim centerNodes As New List(Of Integer)
                Dim Rsize As Double = CountryLookup.NonHelicalSections(_layerSections(L).NonHelicalIndex).R * CountryLookup.GeneralInfo.x / 2
                Dim meshSize = Math.Min(d, Rsize / 2)
                For i = 0 To a.arcsegments.Count - 1
                    If a.arcsegments(i).Active Then
                        ' The test compares squared distance with squared radius within 0.01, so
                        ' the allowed distance error shrinks as the radius grows.
                        If Math.Abs((a.arcsegments(i).Node1.x - b) ^ 2 + (a.arcsegments(i).Node1.y - c) ^ 2 - (Rsize) ^ 2) <= 0.01 Then
                            If Math.Abs((a.arcsegments(i).Node3.x - b) ^ 2 + (a.arcsegments(i).Node3.y - c) ^ 2 - (Rsize) ^ 2) <= 0.01 Then
                                centerNodes.Add(a.arcsegments(i).id)
                            End If
                        End If
                    End If
                Next
                Dim minF, maxF As Double
                ' Example: d = 0.5 and a radius of 0.3 give meshSize 0.15, minF = min(0.3, 0.75) =
                ' 0.3 and maxF = 0.5.
                minF = Math.Min(2 * meshSize, 1.5 * d)
                maxF = d
                a.meshEdgeFields.Add(New MeshFieldedge(a.meshEdgeFields.Count + 1, centerNodes, meshSize, d, minF, maxF))
                ' e keeps the smallest 4 * meshSize seen across layers. With the default start of
                ' 0 and positive sizes it stays 0, so callers must pass a larger value for it to
                ' change.
                e = Math.Min(e, 4 * meshSize)
            Next


        End Sub


        Public Sub pointInPile(ByRef a As Double, ByRef b As Double, ByRef c As Double)

        End Sub
        ''' <summary>
        ''' True when (b, c) is inside, or less than 0.01 outside, the circle of radius a around (d,
        ''' e). A non-numeric a skips both Returns, so the function returns Nothing.
        ''' </summary>
        Public Function pointInPilePerimeter(ByRef a As Object, ByRef b As Double, ByRef c As Double, ByRef d As Double, ByRef e As Double)
            If IsNumeric(a) Then
                Dim pr2 = (b - d) ^ 2
                Dim pr3 = (c - (e)) ^ 2
                Dim r = CDbl(a)
                If ((Math.Sqrt((b - d) ^ 2 + (c - e) ^ 2) - a) < 0.01) Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Function
        ''' <summary>
        ''' True only when (b, c) is strictly inside the circle, with squared distance below a^2 -
        ''' 0.001. With a = 1, a point 1.005 away passes pointInPilePerimeter but fails here.
        ''' </summary>
        Public Function pointWithinPilePerimeter(ByRef a As Object, ByRef b As Double, ByRef c As Double, ByRef d As Double, ByRef e As Double)
            If IsNumeric(a) Then
                Dim pr2 = (b - d) ^ 2
                Dim pr3 = (c - (e)) ^ 2
                Dim r = CDbl(a)
                If (((b - d) ^ 2 + (c - e) ^ 2) - a ^ 2 < -0.001) Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' Has every node record its point loads and every element record its trapezoidal loads.
        ''' </summary>
        Public Sub recordPileLoads()
            For l = 1 To Me.Nodes.Count
                Me.Nodes(l - 1).recordPointLoad3D()
            Next
            For l = 1 To Me.Elements.Count
                Me.Elements(l - 1).recordtrapezoidalLoad3D()
            Next
        End Sub
        Public Sub recordConnectionFEMsoil(ByRef a As List(Of NodeLORNETIA),
                                           ByRef b As Integer,
                                           ByRef c As Integer,
                                           ByRef d As Integer,
                                           ByRef e As Integer,
                                           ByRef f As Boolean)
            ' f selects the interface connection; otherwise a fixed connection is made, with the
            ' same five arguments passed either way.
            If f Then
                interfaceFEMsoilConnection(a, b, c, d, e)
            Else
                fixedFEMsoilConnection(a, b, c, d, e)
            End If
        End Sub

    End Class
    ''' <summary>
    ''' PYmodel codes of a soil layer, as MOD_PyPile and the result tables read them.
    ''' </summary>
    Public Enum SoilPYmodelTypeEnum As Integer
        SandAPI = 0
        SandReese = 1
        SiltReese = 2
        StiffClayReeseNW = 3
        StiffClayReeseW = 4
        WeakRockReese = 5
        ClayMatlock = 6
    End Enum
End Module
