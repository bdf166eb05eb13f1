Partial Friend Class FeModelImporter

    ''' <summary>
    ''' For each pile-wall segment that does not use the continuous-wall model, this samples its
    ''' beam at each stored node and writes the forces into stage column nfi.
    ''' </summary>
    Public Sub ParseToBeamsnonContinuousWalls_DKclasses(ByRef nfi As Integer)
        If IsNothing(Project.Piles) = False Then
            For i = 0 To Project.Piles.Count - 1 Step +1
                For S = 0 To Project.Piles(i).RES.Count - 1 Step +1
                    If UseContinuousWallModelForWallSegment(Project.WallPerimeters(i).SEGS(S), Project.WallPerimeters(i)) = False Then
                        For j = 0 To Project.Piles(i).RES(S).RES.Count - 1 Step +1
                            Dim beam3D = DirectCast(getComponent(Project.Piles(i).RES(S).GetFEMtag(Project.Piles(i).WallIndex, j)), FEgenericBeam3D)
                            With Project.Piles(i).RES(S).RES(j)
                                For k = 0 To .ElementLengths.Count - 1 Step +1
                                    ' ElementLengths and EL hold the node's zv and xv. L is the
                                    ' in-plane distance from node 0: for example (0, 0) to (3, 4)
                                    ' gives 5.
                                    .ElementLengths(k) = beam3D.beamNodes(k).zv
                                    .EL(k) = beam3D.beamNodes(k).xv
                                    Dim L = Math.Sqrt((.ElementLengths(k) - .ElementLengths(0)) ^ 2 + (.EL(k) - .EL(0)) ^ 2)
                                    ' Sampling at L - MeshTolerance and L + MeshTolerance reads
                                    ' just before and just after the node, so a jump at the node
                                    ' shows as separate values, as with ShearI and ShearJ.
                                    .Pressure(k, nfi) = -beam3D.GetN(L - MeshTolerance) 'NLD
                                    .ShearI(k, nfi) = beam3D.GetQ2(L - MeshTolerance) 'NLD
                                    .ShearJ(k, nfi) = beam3D.GetQ2(L + MeshTolerance) 'NLD
                                    .Strain(k, nfi) = beam3D.GetQ1(L - MeshTolerance) 'V
                                    .Curvature(k, nfi) = beam3D.GetQ1(L + MeshTolerance) 'V
                                    .Moment(k, nfi) = -beam3D.GetM1(L - MeshTolerance) 'NLD
                                    .Displacement(k, nfi) = -beam3D.GetM2(L - MeshTolerance) 'NLD

                                Next k
                            End With
                        Next j
                    End If
                Next S
            Next i

        End If
    End Sub
    Public Sub ParseToWalers_DKclasses(ByRef nfi As Integer)
        For i = 0 To Project.Walers.Count - 1 Step +1
            Dim beam3D = DirectCast(getComponent(Project.Walers(i).Tag), FEgenericBeam3D)

            ' Psi is the waler's horizontal angle in radians plus a resource offset; it sets the
            ' direction onto which displacements are projected.
            Dim Psi = Project.Walers(i).GetHorizontalAngleRAD(Project.Nodes, Project.Connectors, Project.WallPerimeters, False) + BinaryResources.GetDouble(12) ' rad
            For j = 0 To Project.Walers(i).Results.SpanLength.Count - 1 Step +1
                Project.Walers(i).Results.RES(nfi).PI(j) = -beam3D.GetN(Project.Walers(i).Results.SpanLength(j) - MeshTolerance)
                Project.Walers(i).Results.RES(nfi).PJ(j) = -beam3D.GetN(Project.Walers(i).Results.SpanLength(j) + MeshTolerance)

                Project.Walers(i).Results.RES(nfi).VI(j) = beam3D.GetQ2(Project.Walers(i).Results.SpanLength(j) - MeshTolerance)
                Project.Walers(i).Results.RES(nfi).VJ(j) = beam3D.GetQ2(Project.Walers(i).Results.SpanLength(j) + MeshTolerance)

                Project.Walers(i).Results.RES(nfi).MI(j) = -beam3D.GetM1(Project.Walers(i).Results.SpanLength(j) - MeshTolerance)
                Project.Walers(i).Results.RES(nfi).MJ(j) = -beam3D.GetM1(Project.Walers(i).Results.SpanLength(j) + MeshTolerance)

                Dim dx = beam3D.GetDX(Project.Walers(i).Results.SpanLength(j) - MeshTolerance)
                Dim dy = beam3D.GetDY(Project.Walers(i).Results.SpanLength(j) - MeshTolerance)
                ' DY = dx cos(Psi) + dy sin(Psi). With Psi = 0 this is dx; with Psi = pi/2 it is
                ' dy.
                Project.Walers(i).Results.RES(nfi).DYI(j) = dx * Math.Cos(Psi) + dy * Math.Sin(Psi)
                dx = beam3D.GetDX(Project.Walers(i).Results.SpanLength(j) + MeshTolerance)
                dy = beam3D.GetDY(Project.Walers(i).Results.SpanLength(j) + MeshTolerance)
                Project.Walers(i).Results.RES(nfi).DYJ(j) = dx * Math.Cos(Psi) + dy * Math.Sin(Psi)
            Next j
            ' Stage extremes are set first; the Math.Max lines then fold them into the envelope
            ' over all stages parsed so far.
            Project.Walers(i).SetMaxMomentShearStage(Project.Walers(i).Results.RES(nfi))
            Project.Walers(i).Results.MMax = Math.Max(Project.Walers(i).Results.MMax, Project.Walers(i).Results.RES(nfi).Mmax)
            Project.Walers(i).Results.Vmax = Math.Max(Project.Walers(i).Results.Vmax, Project.Walers(i).Results.RES(nfi).Vmax)
            Project.Walers(i).Results.Wmax = Math.Max(Project.Walers(i).Results.Wmax, Project.Walers(i).Results.RES(nfi).Wmax)
            Project.Walers(i).Results.QLmax = Math.Max(Project.Walers(i).Results.QLmax, Project.Walers(i).Results.RES(nfi).QLmax)
            Project.Walers(i).Results.Pmax = Math.Max(Project.Walers(i).Results.Pmax, Project.Walers(i).Results.RES(nfi).Pmax)
        Next i
    End Sub
    ''' <summary>
    ''' Records axial force at both ends and the minimum axial force. The primary moment is
    ''' whichever of the larger maximum and the smaller minimum over M1 and M2 has the bigger
    ''' magnitude: for example, a max of 30 and a min of -45 give -45.
    ''' </summary>
    Public Sub ParseToStruts_DKclasses(ByRef nfi As Integer) ' Strutsare Actuators and Struts
        For i = 0 To Project.Struts.Count - 1 Step +1
            Dim beam3D = DirectCast(getComponent(Project.Struts(i).Tag), FEgenericBeam3D)

            Project.Struts(i).MySupport.FxST(nfi) = -beam3D.GetN(MeshTolerance)
            Project.Struts(i).MySupport.AxialForces(nfi) = -beam3D.GetNmin
            Project.Struts(i).MySupport.FxEND(nfi) = -beam3D.GetN(beam3D.L - MeshTolerance)
            Dim Mag1 = Math.Max(beam3D.GetM2max, beam3D.GetM1max)
            Dim Mag2 = Math.Min(beam3D.GetM2min, beam3D.GetM1min)
            If Math.Abs(Mag2) > Math.Abs(Mag1) Then Mag1 = Mag2

            Project.Struts(i).MySupport.MomentsPrimary(nfi) = Mag1
            ' The stage index is clamped to the IsActive bounds. An inactive strut gets a resource
            ' constant as its moment and no sampled points.
            Dim TagInd = Math.Min(CountryLookup.Project3D.Struts(i).IsActive.GetUpperBound(0), nfi)
            If CountryLookup.Project3D.Struts(i).IsActive(TagInd) = False Then Project.Struts(i).MySupport.MomentsPrimary(nfi) = BinaryResources.GetDouble(8)
            Dim point = 0
            If CountryLookup.Project3D.Struts(i).IsActive(TagInd) = True Then
                For j = 0 To beam3D.beamElements.Count - 1 Step +1
                    ' Each element is sampled at k = 0 to GetInt(21), interpolated linearly
                    ' between its end nodes with step k / GetDouble(85). point runs on across
                    ' elements, so the arrays need one slot per sample.
                    For k = 0 To BinaryResources.GetInt(21) Step +1
                        Project.Struts(i).MySupport.FemResults(nfi).x(point) = beam3D.beamElements(j).nodei.x + k / BinaryResources.GetDouble(85) * (beam3D.beamElements(j).nodej.x - beam3D.beamElements(j).nodei.x) 'x
                        Project.Struts(i).MySupport.FemResults(nfi).y(point) = beam3D.beamElements(j).nodei.y + k / BinaryResources.GetDouble(85) * (beam3D.beamElements(j).nodej.y - beam3D.beamElements(j).nodei.y)
                        Project.Struts(i).MySupport.FemResults(nfi).z(point) = beam3D.beamElements(j).nodei.z + k / BinaryResources.GetDouble(85) * (beam3D.beamElements(j).nodej.z - beam3D.beamElements(j).nodei.z)
                        ' L is the 3D distance from the beam's first node and is used as the
                        ' position along the beam for the force lookups.
                        Dim L = Math.Sqrt((Project.Struts(i).MySupport.FemResults(nfi).x(point) - beam3D.beamNodes(0).x) ^ 2 +
                                          (Project.Struts(i).MySupport.FemResults(nfi).y(point) - beam3D.beamNodes(0).y) ^ 2 +
                                          (Project.Struts(i).MySupport.FemResults(nfi).z(point) - beam3D.beamNodes(0).z) ^ 2)
                        Project.Struts(i).MySupport.FemResults(nfi).TopNormal(point) = -beam3D.GetN(L - MeshTolerance)
                        Project.Struts(i).MySupport.FemResults(nfi).BottomNormal(point) = -beam3D.GetN(L + MeshTolerance)

                        Project.Struts(i).MySupport.FemResults(nfi).TopMoment(point) = beam3D.GetM1(L - MeshTolerance)
                        Project.Struts(i).MySupport.FemResults(nfi).BottomMoment(point) = beam3D.GetM1(L + MeshTolerance)

                        Project.Struts(i).MySupport.FemResults(nfi).TopShear(point) = beam3D.GetQ2(L - MeshTolerance)
                        Project.Struts(i).MySupport.FemResults(nfi).BottomShear(point) = beam3D.GetQ2(L + MeshTolerance)

                        Project.Struts(i).MySupport.FemResults(nfi).TopShearY(point) = beam3D.GetQ1(L - MeshTolerance)
                        Project.Struts(i).MySupport.FemResults(nfi).BottomShearY(point) = beam3D.GetQ1(L + MeshTolerance)

                        Project.Struts(i).MySupport.FemResults(nfi).TopMomentY(point) = beam3D.GetM2(L - MeshTolerance)
                        Project.Struts(i).MySupport.FemResults(nfi).BottomMomentY(point) = beam3D.GetM2(L + MeshTolerance)
                        point = point + 1
                    Next k
                Next j
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Only FEtieback3D and FEanchor3D components are handled; any other type leaves the stage
    ''' values unchanged. The axial force is stored as a magnitude and copied into FxST and FxBasic.
    ''' </summary>
    Public Sub ParseToAnchors3D_DKclasses(ByRef nfi As Integer)  ' Strutsare Actuators and Struts
        For i = 0 To Project.Anchors.Count - 1 Step +1
            Dim beam3D = getComponent(Project.Anchors(i).Tag)
            If beam3D.GetType() Is GetType(FEtieback3D) Then
                Dim NLD As Double = beam3D.GetAnchorResult.N
                Project.Anchors(i).MySupport.AxialForces(nfi) = Math.Abs(NLD)
                Project.Anchors(i).MySupport.FxST(nfi) = Project.Anchors(i).MySupport.AxialForces(nfi)
                Project.Anchors(i).MySupport.FxBasic(nfi) = Project.Anchors(i).MySupport.AxialForces(nfi)

            ElseIf beam3D.GetType() Is GetType(FEanchor3D) Then
                Dim NLD As Double = beam3D.N
                Project.Anchors(i).MySupport.AxialForces(nfi) = Math.Abs(NLD)
                Project.Anchors(i).MySupport.FxST(nfi) = Project.Anchors(i).MySupport.AxialForces(nfi)
                Project.Anchors(i).MySupport.FxBasic(nfi) = Project.Anchors(i).MySupport.AxialForces(nfi)

            End If

        Next i
    End Sub
    ''' <summary>
    ''' For items of the selected type, this creates missing results and resizes them to the total
    ''' stage count and the footing's plate count.
    ''' </summary>
    Public Sub ParseResizeDKsupportElementResults(ByRef NfazaTotal As Integer)
        For Each Josc In Project.Excavations
            For Each j In Josc.Items
                If j.Type = BinaryResources.GetInt(ArgSlotFifteen) Then
                    If j.Results Is Nothing Then
                        j.Results = New MOD_HelicalPileResults.HelicalPileResults
                    End If
                    Dim NPLATE = j.Footing.Element.nPlates()
                    j.Results.Redim_ResultsNstages(NfazaTotal, False, NPLATE)
                End If
            Next j
        Next Josc
    End Sub
    ''' <summary>
    ''' The argument is the stage index being parsed, which Parse_DkClasses passes as pn. The guard
    ''' tests the importer's own Piles collection.
    ''' </summary>
    Public Sub ParsePilesTo_DKsupportElementGroups(ByRef NfazaTotal As Integer)
        If Piles Is Nothing = False Then
            For Each Josc In Project.Excavations
                Call ParsePilesElementsForSupportElementGroup(Josc, NfazaTotal)
            Next

        End If
    End Sub
    Public Sub ParsePilesElementsForSupportElementGroup(ByRef Josc As SupportGroupUtils.SupportGroup, ByRef nfi As Integer)
        For Each j In Josc.Items
            If j.Type = BinaryResources.GetInt(ArgSlotFifteen) Then
                Call ParsePilesToSupportElementDK(j, nfi)
            End If
        Next j
    End Sub
    ''' <summary>
    ''' Returns without change when no component matches the tag. j.Results must already exist,
    ''' since its active flag is set before parsing.
    ''' </summary>
    Public Sub ParsePilesToSupportElementDK(ByRef j As SupportElements.SupportElement, ByRef nfi As Integer)
        Dim Pile3D = DirectCast(getComponent(j.Tag), FEpile3D)
        If Pile3D Is Nothing Then Exit Sub
        Dim NPLATE = j.Footing.Element.nPlates()
        j.Results.IsActive(nfi) = j.IsActive(nfi)
        Call ParseFEgenericBeamToHelicalPileResults(Pile3D, nfi, j.Results, NPLATE)
    End Sub
    ''' <summary>
    ''' Samples pile segment 0 at every beam node, stored from the upper end downwards. Coordinates
    ''' are always recorded; forces and displacements are recorded only when the stage is active.
    ''' Values at point 0 then set the pile-head loads.
    ''' </summary>
    Public Sub ParseFEgenericBeamToHelicalPileResults(ByRef Pile3D As FEpile3D, ByRef nfi As Integer, ByRef DeepWaSoilMesh As MOD_HelicalPileResults.HelicalPileResults, ByRef NPLATE As Integer)
        Dim PileBeamElementsKountaktou = Pile3D.pileSegments(0).beamNodes.Count - 1
        ' A Nothing argument is replaced by a new instance and passed back through ByRef.
        If DeepWaSoilMesh Is Nothing Then DeepWaSoilMesh = New MOD_HelicalPileResults.HelicalPileResults
        ' Stress points are sized only on stage 0, with upper bound equal to the last node index;
        ' later stages reuse that storage.
        If nfi = 0 Then DeepWaSoilMesh.RedimStressPoints(DeepWaSoilMesh.StressPoints, PileBeamElementsKountaktou)
        Dim lkatw = 0
        Dim ypsos = PileBeamElementsKountaktou
        Dim reversi = 1
        ' Example: five nodes with node 0 at z = -10 and node 4 at z = 0. The swap makes i run 4,
        ' 3, ..., 0 with step -1, so indice 0 is the top node.
        If Pile3D.pileSegments(0).beamNodes(0).z < Pile3D.pileSegments(0).beamNodes(PileBeamElementsKountaktou).z Then
            GeometryHelpers.SwapValues(lkatw, ypsos)
            reversi = -1
        End If
        Dim L As Double
        Dim indice = -1
        For i = lkatw To ypsos Step reversi
            indice = indice + 1
            DeepWaSoilMesh.StressPoints(nfi).X(indice) = Pile3D.pileSegments(0).beamNodes(i).x
            DeepWaSoilMesh.StressPoints(nfi).Y(indice) = Pile3D.pileSegments(0).beamNodes(i).y
            DeepWaSoilMesh.StressPoints(nfi).Z(indice) = Pile3D.pileSegments(0).beamNodes(i).z
        Next
        If DeepWaSoilMesh.IsActive(nfi) Then
            indice = -1
            Dim reduceToGroundWaterFactor = Me.Project.GeneralInfo.z '1 xwris antifras
            For i = lkatw To ypsos Step reversi
                indice = indice + 1
                ' L is measured from beamNodes(0) whichever way the walk runs, so it gives the
                ' same position along the segment in either order.
                L = Math.Sqrt((Pile3D.pileSegments(0).beamNodes(0).x - Pile3D.pileSegments(0).beamNodes(i).x) ^ 2 + (Pile3D.pileSegments(0).beamNodes(0).y - Pile3D.pileSegments(0).beamNodes(i).y) ^ 2 + (Pile3D.pileSegments(0).beamNodes(0).z - Pile3D.pileSegments(0).beamNodes(i).z) ^ 2)

                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).Paxial = -Pile3D.pileSegments(0).GetN(L - MeshTolerance)
                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).PaxialBot = -Pile3D.pileSegments(0).GetN(L + MeshTolerance)
                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).MTOP_XX = Pile3D.pileSegments(0).GetM1(L - MeshTolerance)
                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).MBOT_XX = Pile3D.pileSegments(0).GetM1(L + MeshTolerance)
                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).MTOP_YY = Pile3D.pileSegments(0).GetM2(L - MeshTolerance)
                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).MBOT_YY = Pile3D.pileSegments(0).GetM2(L + MeshTolerance)

                ' Displacements are scaled by GeneralInfo.z, the same factor the utility-line
                ' reader uses.
                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).DX = Pile3D.pileSegments(0).GetDX(L) * reduceToGroundWaterFactor
                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).DY = Pile3D.pileSegments(0).GetDY(L) * reduceToGroundWaterFactor
                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).DZ = Pile3D.pileSegments(0).GetDZ(L) * reduceToGroundWaterFactor

                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).VTOP_XX = Pile3D.pileSegments(0).GetQ1(L - MeshTolerance)
                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).VBOT_XX = Pile3D.pileSegments(0).GetQ1(L + MeshTolerance)
                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).VTOP_YY = Pile3D.pileSegments(0).GetQ2(L - MeshTolerance)
                DeepWaSoilMesh.StressPoints(nfi).PYpileRES(indice).VBOT_YY = Pile3D.pileSegments(0).GetQ2(L + MeshTolerance)
            Next
            ' At the first stored point the top-side axial value is replaced by the bottom-side
            ' one. Fx then takes the larger and FxTension the smaller of it and a resource
            ' constant.
            DeepWaSoilMesh.StressPoints(nfi).PYpileRES(0).Paxial = DeepWaSoilMesh.StressPoints(nfi).PYpileRES(0).PaxialBot
            DeepWaSoilMesh.Fx(nfi) = Math.Max(DeepWaSoilMesh.StressPoints(nfi).PYpileRES(0).Paxial, BinaryResources.GetDouble(8))
            DeepWaSoilMesh.FxTension(nfi) = Math.Min(DeepWaSoilMesh.StressPoints(nfi).PYpileRES(0).Paxial, BinaryResources.GetDouble(8))

            ' Pile-head shears and moments are taken from the below-node side of point 0.
            DeepWaSoilMesh.LoadVx(nfi) = DeepWaSoilMesh.StressPoints(nfi).PYpileRES(0).VBOT_XX
            DeepWaSoilMesh.LoadVy(nfi) = DeepWaSoilMesh.StressPoints(nfi).PYpileRES(0).VBOT_YY
            DeepWaSoilMesh.LoadMxx(nfi) = DeepWaSoilMesh.StressPoints(nfi).PYpileRES(0).MBOT_XX
            DeepWaSoilMesh.LoadMyy(nfi) = DeepWaSoilMesh.StressPoints(nfi).PYpileRES(0).MBOT_YY
        End If
    End Sub
    ''' <summary>
    ''' Creates missing result objects for every footing pile and resizes them to the total stage
    ''' count and the pile's plate count.
    ''' </summary>
    Public Sub ParseResizeDKfootingPileResults(ByRef NfazaTotal As Integer)
        For Each Isa In Project.Footings
            For Each j In Isa.Piles
                If j.Element.MyRes Is Nothing Then j.Element.MyRes = New MOD_HelicalPileResults.HelicalPileResults
                Dim NPLATE = j.Element.nPlates()
                j.Element.MyRes.Redim_ResultsNstages(NfazaTotal, False, NPLATE)
            Next j
        Next Isa

    End Sub
    Public Sub ParseDKfootingPiles(ByRef faa As List(Of FootingModule.Footing), ByRef nfi As Integer)
        For Each Isa In faa
            If Isa Is Nothing = False Then
                Call ParseDKfootingPiles(Isa, nfi)
            End If
        Next Isa
    End Sub
    ''' <summary>
    ''' Components are looked up as "FEpile3D_" &amp; TAG &amp; "_" &amp; index. The first missing
    ''' pile ends this footing's loop, so later piles are not parsed.
    ''' </summary>
    Public Sub ParseDKfootingPiles(ByRef faa As FootingModule.Footing, ByRef nfi As Integer)
        If faa.Piles.Count = 0 Then Exit Sub
        For i = 0 To faa.Piles.Count - 1 Step +1
            Dim s As String = "FEpile3D_" & faa.TAG & "_" & i
            Dim Pile3D = DirectCast(getComponent(s), FEpile3D)
            If Pile3D Is Nothing Then Exit Sub
            Dim NPLATE = faa.Piles(i).Element.nPlates()
            ' The stage is clamped to the footing's IsActive bounds, so stage 6 with upper bound 4
            ' uses index 4. An inactive footing forces every pile's flag to False.
            Dim iDK = Math.Min(nfi, faa.IsActive.GetUpperBound(0))
            faa.Piles(i).Element.MyRes.IsActive(nfi) = faa.Piles(i).Element.IsActive(iDK)
            If faa.IsActive(iDK) = False Then faa.Piles(i).Element.MyRes.IsActive(nfi) = False
            Call ParseFEgenericBeamToHelicalPileResults(Pile3D, nfi, faa.Piles(i).Element.MyRes, NPLATE)
        Next i
    End Sub
    ' Building footing pile results
    Public Sub ParseResizeDKBuildingFooringPileResults(ByRef NfazaTotal As Integer)
        ' Same sizing as the footing version, applied to every footing of every building.
        For Each Bd In Project.FoundationElements
            For Each Isa As FootingModule.Footing In Bd.Foot
                For Each j In Isa.Piles
                    If j.Element.MyRes Is Nothing Then j.Element.MyRes = New MOD_HelicalPileResults.HelicalPileResults
                    Dim NPLATE = j.Element.nPlates()
                    j.Element.MyRes.Redim_ResultsNstages(NfazaTotal, False, NPLATE)
                Next j
            Next Isa
        Next Bd

    End Sub
    ''' <summary>
    ''' Each building in the list is parsed through the single-building overload.
    ''' </summary>
    Public Sub ParseBuildingPiles(ByRef faas As List(Of BuildingModel.Building), ByRef nfi As Integer)
        For Each faa In faas
            Call ParseBuildingPiles(faa, nfi)
        Next
    End Sub
    ''' <summary>
    ''' Footings or pile lists that are Nothing are skipped; the rest go through the footing parser,
    ''' with its same naming and stop-at-first-missing rule.
    ''' </summary>
    Public Sub ParseBuildingPiles(ByRef faa As BuildingModel.Building, ByRef nfi As Integer)
        For Each Isa As FootingModule.Footing In faa.Foot
            If Isa Is Nothing = False Then
                If Isa.Piles Is Nothing = False Then
                    Call ParseDKfootingPiles(Isa, nfi)
                End If
            End If
        Next Isa
    End Sub


End Class
