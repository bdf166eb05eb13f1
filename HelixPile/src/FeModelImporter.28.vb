Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Adds up nodal soil displacements stage by stage from 0 to pn. After each stage it copies the
    ''' running totals onto all ten nodes of every utility-line element, so the final values are
    ''' those after the last stage read.
    ''' </summary>
    Friend Sub ReadSoilDisplacementsToUtilityLinesExternal(ByRef pn As Integer, ByRef utilitylines As List(Of FEquadTetrahedral3D))

        ' The arrays are indexed by node position; the elements' one-based node ids map to index
        ' id - 1.
        Dim DisplacementX(Nodes2.Count - 1) As Double
        Dim DisplacementY(Nodes2.Count - 1) As Double
        Dim DisplacementZ(Nodes2.Count - 1) As Double

        ' The loop ends at the first stage that is not calculated or has no file, so later stages
        ' are never added.
        For i = 0 To pn 'stage
            If IsCalculated(i) = False Then Exit For
            Dim x As String = UnitConversions.ColumnHeaderText & "_Data.FELabClasses.MySoil3Ddisplacements_" & DSindex & "_" & (i + 1) & ".Dot"
            If My.Computer.FileSystem.FileExists(x) = False Then Exit For
            Dim m = New IO.StreamReader(x)

            For j = 0 To Nodes2.Count - 1
                Try
                    Dim s As String = m.ReadLine()
                    ' Fields split on commas or spaces. Fields 0 to 2 are the x, y and z
                    ' increments.
                    Dim words() As String = s.Split(New String() {",", " "}, StringSplitOptions.RemoveEmptyEntries)

                    If Nodes(j).Ndof = 3 Then 'skip if node coupled with Soil3D solid Tetra
                        ' Increments add across stages. With GeneralInfo.z = 1000, values 0.002 in
                        ' stage 0 and 0.003 in stage 1 give a total of 5.
                        DisplacementX(j) += CDbl(words(0)) * Project.GeneralInfo.z
                        DisplacementY(j) += CDbl(words(1)) * Project.GeneralInfo.z
                        DisplacementZ(j) += CDbl(words(2)) * Project.GeneralInfo.z
                    End If
                Catch ex As Exception
                End Try
            Next
            ' A line that fails to parse adds nothing for that node in this stage; the loop still
            ' goes on to the next node.
            m.Close()

            For j = 0 To utilitylines.Count - 1
                ' Every stage overwrites the line nodes, so the values left are those of the last
                ' stage processed.
                utilitylines(j).Node1.ux = DisplacementX(utilitylines(j).Node1.id - 1)
                utilitylines(j).Node1.uy = DisplacementY(utilitylines(j).Node1.id - 1)
                utilitylines(j).Node1.uz = DisplacementZ(utilitylines(j).Node1.id - 1)
                utilitylines(j).Node2.ux = DisplacementX(utilitylines(j).Node2.id - 1)
                utilitylines(j).Node2.uy = DisplacementY(utilitylines(j).Node2.id - 1)
                utilitylines(j).Node2.uz = DisplacementZ(utilitylines(j).Node2.id - 1)
                utilitylines(j).Node3.ux = DisplacementX(utilitylines(j).Node3.id - 1)
                utilitylines(j).Node3.uy = DisplacementY(utilitylines(j).Node3.id - 1)
                utilitylines(j).Node3.uz = DisplacementZ(utilitylines(j).Node3.id - 1)
                utilitylines(j).Node4.ux = DisplacementX(utilitylines(j).Node4.id - 1)
                utilitylines(j).Node4.uy = DisplacementY(utilitylines(j).Node4.id - 1)
                utilitylines(j).Node4.uz = DisplacementZ(utilitylines(j).Node4.id - 1)
                utilitylines(j).Node5.ux = DisplacementX(utilitylines(j).Node5.id - 1)
                utilitylines(j).Node5.uy = DisplacementY(utilitylines(j).Node5.id - 1)
                utilitylines(j).Node5.uz = DisplacementZ(utilitylines(j).Node5.id - 1)
                utilitylines(j).Node6.ux = DisplacementX(utilitylines(j).Node6.id - 1)
                utilitylines(j).Node6.uy = DisplacementY(utilitylines(j).Node6.id - 1)
                utilitylines(j).Node6.uz = DisplacementZ(utilitylines(j).Node6.id - 1)
                utilitylines(j).Node7.ux = DisplacementX(utilitylines(j).Node7.id - 1)
                utilitylines(j).Node7.uy = DisplacementY(utilitylines(j).Node7.id - 1)
                utilitylines(j).Node7.uz = DisplacementZ(utilitylines(j).Node7.id - 1)
                utilitylines(j).Node8.ux = DisplacementX(utilitylines(j).Node8.id - 1)
                utilitylines(j).Node8.uy = DisplacementY(utilitylines(j).Node8.id - 1)
                utilitylines(j).Node8.uz = DisplacementZ(utilitylines(j).Node8.id - 1)
                utilitylines(j).Node9.ux = DisplacementX(utilitylines(j).Node9.id - 1)
                utilitylines(j).Node9.uy = DisplacementY(utilitylines(j).Node9.id - 1)
                utilitylines(j).Node9.uz = DisplacementZ(utilitylines(j).Node9.id - 1)
                utilitylines(j).Node10.ux = DisplacementX(utilitylines(j).Node10.id - 1)
                utilitylines(j).Node10.uy = DisplacementY(utilitylines(j).Node10.id - 1)
                utilitylines(j).Node10.uz = DisplacementZ(utilitylines(j).Node10.id - 1)
            Next

            ' The reset comes after the copy, so the lines keep this stage's totals and the next
            ' stage starts again from zero.
            If Project.StageProperties(i).FE_resetdisps = True Then
                For j = 0 To Nodes2.Count - 1
                    DisplacementX(j) = 0
                    DisplacementY(j) = 0
                    DisplacementZ(j) = 0
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Imports one stage: soil displacement, yield state and stresses first, then every structural
    ''' collection from the shared stress table, then displacement sets, and finally the min/max
    ''' aggregation.
    ''' </summary>
    Friend Sub readResultsDyna(ByRef currentstage As String, ByRef NstagesBeforeDynamicModel As Integer)
        Dim i As Integer = 0
        ' When IsEnabled is set, the results read are one stage back: currentstage 5 reads stage
        ' 4. IsCalculated, ReadLineResults3D and the damage lookups still use currentstage
        ' unshifted.
        If IsEnabled = True Then i = 1
        Dim rn As Double(,)

        importDisplacement(currentstage - i)
        importsoilDisplacement(currentstage - i)
        importSoilYielded(currentstage - i)
        ' VB upper bounds are inclusive, so rn has ElementCount + 1 rows. readStress fills it
        ' once, and importsoilStress and every Import call below share it.
        ReDim rn(ElementCount, BinaryResources.GetInt(79) - 1)
        readStress(rn, currentstage - i)
        ' This uses the table overload, so no stress file is opened for the soil.
        importsoilStress(rn, currentstage - i)

        ' The structural import and displacement sets run only for a calculated stage; the
        ' aggregation below runs either way.
        If IsCalculated(currentstage) Then
            For n = 0 To walls.Count - 1 'import walls
                walls(n).Import(rn, currentstage - i)
            Next
            For n = 0 To SecondaryBeams.Count - 1 'import Struts
                SecondaryBeams(n).Import(rn, currentstage - i)
            Next
            For n = 0 To StrutBeams.Count - 1 'import Braces
                StrutBeams(n).Import(rn, currentstage - i)
            Next
            For n = 0 To Slabs2.Count - 1 'import waleres
                Slabs2(n).Import(rn, currentstage - i)
            Next
            For n = 0 To Anchors.Count - 1 'import anchors
                Anchors(n).Import(rn, currentstage - i)
            Next
            For n = 0 To Tiebacks.Count - 1 'import Ankers
                Tiebacks(n).Import(rn, currentstage - i)
            Next
            For n = 0 To GenericBeams.Count - 1 'import generic beams
                GenericBeams(n).Import(rn, currentstage - i)
            Next
            For n = 0 To Foundations.Count - 1 'import foundations
                Foundations(n).Import(rn, currentstage - i)
            Next
            For n = 0 To Piles.Count - 1 'import piles
                Piles(n).Import(rn, currentstage - i)
            Next
            For n = 0 To Slabs3.Count - 1 'import Anker walls
                Slabs3(n).Import(rn, currentstage - i)
            Next
            For n = 0 To SecondaryTiebacks.Count - 1 'import Anker walls
                SecondaryTiebacks(n).Import(rn, currentstage - i)
            Next
            For n = 0 To Buildings.Count - 1 'import building walls
                Buildings(n).Import(rn, currentstage - i)
            Next
            ' Owner result sets take displacements interpolated from the soil elements.
            ReadLineResults3D(currentstage, TetraElements)
            For Each w In Project.FoundationElements
                If w.DamageAnalysisMode >= 3 Then
                    ' The stage is clamped to the last IsActive index, so stage 5 with upper bound
                    ' 3 tests IsActive(3).
                    If w.IsActive(Math.Min(w.IsActive.GetUpperBound(0), CInt(currentstage))) Then
                        GetDdisplacement_BuildingWallResults(w, currentstage, TetraElements)
                    End If
                End If
            Next
            For Each w In Project.ExtrudedStructures
                If w.DamageAnalysisMode >= 3 Then
                    If w.IsActive(currentstage) Then
                        ' A failure for one extruded structure is swallowed so the others
                        ' continue.
                        Try
                            GetDdisplacement_ExtrudedStructureWallResults(w, currentstage, TetraElements)
                        Catch : End Try
                    End If
                End If
            Next
        End If
        AggragateBeamResults()
        AggragateShellResults()

    End Sub
    ''' <summary>
    ''' Linear scan: returns the value from the first element containing the point. It returns 0
    ''' when no element does, so 0 also means "outside the mesh".
    ''' </summary>
    Public Function GetResultAtSoil(ByRef pn As Integer, ByRef X As Double, ByRef Y As Double, ByRef Z As Double) As Double
        For p2 = 0 To TetraElements.Count - 1
            If TetraElements(p2).IsWithin(X, Y, Z) = True Then
                Return TetraElements(p2).InterpolateValue(pn, X, Y, Z)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Points outside every element add no entry, so the returned list can be shorter than points
    ''' and its indices then no longer line up with them.
    ''' </summary>
    Public Function GetResultAtSoil_ListofPoints(ByRef pn As Integer, ByRef points As List(Of FEnode3D)) As List(Of Double)
        Dim vals As New List(Of Double)
        For Each p In points
            For p2 = 0 To TetraElements.Count - 1
                If TetraElements(p2).IsWithin(p.x, p.y, p.z) = True Then
                    vals.Add(TetraElements(p2).InterpolateValue(pn, p.x, p.y, p.z))
                    Exit For
                End If
            Next
        Next
        Return vals
    End Function
    ''' <summary>
    ''' Each point contained in an element yields its interpolated displacement with Z negated;
    ''' points outside all elements are dropped.
    ''' </summary>
    Public Function GetDisplacementAtSoil_ListofPoints(ByRef points As List(Of FEnode3D)) As List(Of SlabReinforcement.SlabPoint)
        Dim vals As New List(Of SlabReinforcement.SlabPoint)
        For Each p In points
            For p2 = 0 To TetraElements.Count - 1
                If TetraElements(p2).IsWithin(p.x, p.y, p.z) = True Then
                    Dim res() As Double = TetraElements(p2).InterpolateDisplacement3D(p.x, p.y, p.z)
                    Dim U As New SlabReinforcement.SlabPoint
                    U.X = res(0)
                    U.Y = res(1)
                    U.Z = -res(2) 'down is positive
                    vals.Add(U)
                    Exit For
                End If
            Next
        Next
        Return vals
    End Function
    ''' <summary>
    ''' Same as the FEnode3D overload, taking coordinates from SlabPoint fields.
    ''' </summary>
    Public Function GetDisplacementAtSoil_ListofPoints(ByRef points As List(Of SlabReinforcement.SlabPoint)) As List(Of SlabReinforcement.SlabPoint)
        Dim vals As New List(Of SlabReinforcement.SlabPoint)
        For Each p In points
            For p2 = 0 To TetraElements.Count - 1
                If TetraElements(p2).IsWithin(p.X, p.Y, p.Z) = True Then
                    Dim res() As Double = TetraElements(p2).InterpolateDisplacement3D(p.X, p.Y, p.Z)
                    Dim U As New SlabReinforcement.SlabPoint
                    U.X = res(0)
                    U.Y = res(1)
                    U.Z = -res(2) 'down is positive
                    vals.Add(U)
                    Exit For
                End If
            Next
        Next
        Return vals
    End Function
    ''' <summary>
    ''' Sets the displacement and its magnitudes. For example (3, 4, -12) gives Z = 12, Dxy = 5 and
    ''' Dxyz = 13. DIR is left as it was when the horizontal movement is exactly zero.
    ''' </summary>
    Public Sub GetDisplacementAtSoil_NodeResult3Dset(ByRef res As ResultModels.StageResult)
        For Each r In res.RES
            For p2 = 0 To TetraElements.Count - 1
                If TetraElements(p2).IsWithin(r.POS.X, r.POS.Y, r.POS.Z) = True Then
                    Dim resdisp() As Double = TetraElements(p2).InterpolateDisplacement3D(r.POS.X, r.POS.Y, r.POS.Z)
                    Dim U As New SlabReinforcement.SlabPoint
                    U.X = resdisp(0)
                    U.Y = resdisp(1)
                    U.Z = -resdisp(2) 'Down is positive
                    r.Displacement = U
                    r.Dxy = Math.Sqrt(U.X ^ 2 + U.Y ^ 2)
                    r.Dxyz = Math.Sqrt(r.Dxy ^ 2 + U.Z ^ 2)
                    If r.Dxy = 0 Then Exit For
                    r.DIR = GeometryHelpers.FindAnglefromX(U.X, U.Y, 0, 0)
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Same as the one-argument overload, but it searches the given element list; ReadLineResults3D
    ''' calls it with the soil elements.
    ''' </summary>
    Public Sub GetDisplacementAtSoil_NodeResult3Dset(ByRef res As ResultModels.StageResult, ByRef utilitylines As List(Of FEquadTetrahedral3D))
        For Each r In res.RES
            For p2 = 0 To utilitylines.Count - 1
                If utilitylines(p2).IsWithin(r.POS.X, r.POS.Y, r.POS.Z) = True Then
                    Dim resdisp() As Double = utilitylines(p2).InterpolateDisplacement3D(r.POS.X, r.POS.Y, r.POS.Z)
                    Dim U As New SlabReinforcement.SlabPoint
                    U.X = resdisp(0)
                    U.Y = resdisp(1)
                    U.Z = -resdisp(2) 'Down is positive
                    r.Displacement = U
                    r.Dxy = Math.Sqrt(U.X ^ 2 + U.Y ^ 2)
                    r.Dxyz = Math.Sqrt(r.Dxy ^ 2 + U.Z ^ 2)
                    If r.Dxy = 0 Then Exit For
                    r.DIR = GeometryHelpers.FindAnglefromX(U.X, U.Y, 0, 0)
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' p and ix are passed ByRef through every load, so the element found for one load's nodes is
    ''' tried first for the next. This keeps the scan short when nodes are close together.
    ''' </summary>
    Public Sub GetDdisplacement_BuildingWallResults(ByRef w As BuildingModel.Building, ByRef pn As Integer, ByRef Lines As List(Of FEquadTetrahedral3D))
        Dim BaseElevation As Double = w.GetBaseElevation
        Dim ix = -1
        Dim p As FEquadTetrahedral3D = Nothing
        For Each beam In w.Loads
            If pn <= beam.RES.Count - 1 Then
                GetDisplacementAtSoil_WallDamageStageResults(beam.RES(pn), BaseElevation, p, ix, beam, Lines)
            End If
        Next
    End Sub
    ''' <summary>
    ''' For each node, the cached element is tried first; if the node is outside it, Lines is
    ''' scanned and the hit is cached in line and ind. A node outside every element keeps its old
    ''' values.
    ''' </summary>
    Public Sub GetDisplacementAtSoil_WallDamageStageResults(ByRef r As DamageModule.StageResult, ByRef baseElevation As Double, ByRef line As FEquadTetrahedral3D, ByRef ind As Integer, ByRef beam As DamageModule.Building, ByRef Lines As List(Of FEquadTetrahedral3D))
        If beam.Nodes IsNot Nothing Then
            Dim nu = beam.Nodes.GetUpperBound(0)
            ' At least two nodes are needed, because the skew comes from the first and last node.
            If nu > 0 Then
                Dim Skewangle As Double = GeometryHelpers.FindAnglefromX(beam.Nodes(0), beam.Nodes(nu))
                For i = 0 To beam.Nodes.GetUpperBound(0)
                    If line IsNot Nothing AndAlso line.IsWithin(beam.Nodes(i).X, beam.Nodes(i).Y, baseElevation) Then
                        Dim resdisp() As Double = line.InterpolateDisplacement3D(beam.Nodes(i).X, beam.Nodes(i).Y, baseElevation)
                        ' Values are scaled by GeneralInfo.x and all sampled at the base
                        ' elevation.
                        r.Slope(i) = resdisp(0) * Project.GeneralInfo.x
                        r.Tilt(i) = resdisp(1) * Project.GeneralInfo.x
                        r.Settlement(i) = -resdisp(2) * Project.GeneralInfo.x 'down is positive
                        ' Rotation projects Slope and Tilt onto the first-to-last node direction;
                        ' with skew 0 it equals Slope.
                        r.Rotation(i) = r.Slope(i) * Math.Cos(Skewangle) + r.Tilt(i) * Math.Sin(Skewangle)
                    Else
                        For l = 0 To Lines.Count - 1
                            If Lines(l).IsWithin(beam.Nodes(i).X, beam.Nodes(i).Y, baseElevation) Then
                                ind = l
                                line = Lines(l)
                                Dim resdisp() As Double = Lines(l).InterpolateDisplacement3D(beam.Nodes(i).X, beam.Nodes(i).Y, baseElevation)

                                r.Slope(i) = resdisp(0) * Project.GeneralInfo.x
                                r.Tilt(i) = resdisp(1) * Project.GeneralInfo.x
                                r.Settlement(i) = -resdisp(2) * Project.GeneralInfo.x 'down is positive
                                r.Rotation(i) = r.Slope(i) * Math.Cos(Skewangle) + r.Tilt(i) * Math.Sin(Skewangle)
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same flow as the building version, with the base elevation taken from ReturnBaseNodeZ.
    ''' </summary>
    Public Sub GetDdisplacement_ExtrudedStructureWallResults(ByRef w As BuildingDamageAnalysis.Building, ByRef pn As Integer, ByRef Lines As List(Of FEquadTetrahedral3D))
        Dim BaseElevation As Double = w.ReturnBaseNodeZ
        Dim ix = -1
        Dim p As FEquadTetrahedral3D = Nothing
        For Each beam In w.Buildings
            If pn <= beam.RES.Count - 1 Then
                GetDisplacementAtSoil_WallDamageStageResults(beam.RES(pn), BaseElevation, p, ix, beam, Lines)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sizes every result container for Nstages before any stage is parsed. It resets walers, sizes
    ''' pile-segment results, creates the strut FEM arrays, and then the support, footing,
    ''' building-pile and damage containers.
    ''' </summary>
    Public Sub prepareFor_Parse_DKClasses()
        Dim stages As Integer
        For i = 0 To Project.Walers.Count - 1
            Project.Walers(i).ResetForFEM(Project, i)
        Next
        For i = 0 To Project.Piles.Count - 1
            For j = 0 To Project.Piles(i).RES.Count - 1
                For k = 0 To Project.Piles(i).RES(j).RES.Count - 1
                    ' Project.WallPerimeters(i) is paired with Project.Piles(i), and segment j
                    ' with RES(j), by index, so both lists must share the same order.
                    If UseContinuousWallModelForWallSegment(Project.WallPerimeters(i).SEGS(j), Project.WallPerimeters(i)) = False Then
                        Dim beamm As HelixPile.FEgenericBeam3D = getComponent(Project.Piles(i).RES(j).GetFEMtag(Project.Piles(i).WallIndex, k))

                        ' Discrete-wall segments get one slot per beam node; continuous-wall
                        ' segments get a fixed count.
                        Project.Piles(i).RES(j).RES(k).RedimResults(Nstages, beamm.beamNodes.Count - 1)
                    Else
                        Project.Piles(i).RES(j).RES(k).RedimResults(Nstages, BinaryResources.GetInt(76))
                    End If
                Next
            Next
        Next
        For i = 0 To Project.Struts.Count - 1
            ' Creates Nstages + 1 entries, indexed 0 to Nstages.
            Project.Struts(i).MySupport.FemResults = New HelixPile.supportElement_FEMresults(Nstages) {}
            Dim beamm As HelixPile.FEgenericBeam3D = getComponent(Project.Struts(i).Tag)
            For n = 0 To Nstages
                Project.Struts(i).MySupport.FemResults(n) = New HelixPile.supportElement_FEMresults(Project.GeneralInfo)
                ' Size scales with the strut's element count; ParseToStruts_DKclasses fills it
                ' point by point across the elements.
                Project.Struts(i).MySupport.FemResults(n).redimResults(beamm.beamElements.Count * BinaryResources.GetDouble(127))
            Next
        Next
        stages = Nstages
        ParseResizeDKsupportElementResults(stages)
        ParseResizeDKfootingPileResults(stages)
        ParseResizeDKBuildingFooringPileResults(stages)
        SetDamageAssementResults(Project, stages)
    End Sub
    ''' <summary>
    ''' Copies stage pn's FE results into the design classes. It depends on
    ''' prepareFor_Parse_DKClasses having sized the arrays first. ExtraValue is computed after the
    ''' strut and anchor parsers have run for this stage.
    ''' </summary>
    Public Sub Parse_DkClasses(ByRef pn As Integer)
        ParseToBeamsnonContinuousWalls_DKclasses(pn)
        ParseToWalers_DKclasses(pn)
        ParseToStruts_DKclasses(pn)
        ParseToAnchors3D_DKclasses(pn)
        Project.ExtraValue = PlanDrawing.PlanRenderer.DrawPlan_MaxSupportReaction(Project.Struts, Project.Anchors)
        ParsePilesTo_DKsupportElementGroups(pn)
        ParseDKfootingPiles(Project.Footings, pn)
        ParseBuildingPiles(Project.FoundationElements, pn)

    End Sub
End Class
