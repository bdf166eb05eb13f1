Partial Friend Class FeModelImporter

	''' <summary>
	''' Every pair of perimeter vertices (f at i, g at j) that NodesMatchPlan reports as coinciding
	''' is recorded in the parallel lists idxF and idxG. A vertex can be recorded more than once if
	''' it matches several vertices on the other slab. Without the punching-shear check, two
	''' recorded pairs are enough. With the check, the Z ranges of the matched vertices on the two
	''' slabs must also nest or overlap.
	''' </summary>
	Public Function FEslabs3DhaveMatchingJoints(ByRef f As FEslab3D, ByRef g As FEslab3D, checkPunchingShear As Boolean) As Boolean
		Dim idxF As New List(Of Integer)
		Dim idxG As New List(Of Integer)
		For i = 0 To f.PerimeterX.GetUpperBound(0)
			For j = 0 To g.PerimeterX.GetUpperBound(0)
				Dim P1 As New SlabReinforcement.SlabPoint(f.PerimeterX(i), f.PerimeterY(i), f.PerimeterZ(i))
				Dim P2 As New SlabReinforcement.SlabPoint(g.PerimeterX(j), g.PerimeterY(j), g.PerimeterZ(j))
				If GeometryHelpers.NodesMatchPlan(P1, P2, True) Then
					idxF.Add(i)
					idxG.Add(j)
				End If
			Next
		Next
		If checkPunchingShear = True Then
			' Returning when there are fewer than two pairs also keeps idxG(0) and idxF(0) below
			' from being read on an empty list.
			If idxF.Count <= 1 Then
				Return False
			End If
			' Both extremes start from the first matched vertex and are then widened over all
			' matched vertices of g. The loop below does the same for f.
			Dim maxZG As Double = g.PerimeterZ(idxG(0))
			Dim minZG As Double = g.PerimeterZ(idxG(0))
			For i = 0 To idxG.Count - 1
				maxZG = Math.Max(maxZG, g.PerimeterZ(idxG(i)))
				minZG = Math.Min(minZG, g.PerimeterZ(idxG(i)))
			Next
			Dim maxZF As Double = f.PerimeterZ(idxF(0))
			Dim minZF As Double = f.PerimeterZ(idxF(0))
			For i = 0 To idxF.Count - 1
				maxZF = Math.Max(maxZF, f.PerimeterZ(idxF(i)))
				minZF = Math.Min(minZF, f.PerimeterZ(idxF(i)))
			Next
			' The branches test the intervals G=[minZG,maxZG] and F=[minZF,maxZF]. The first
			' passes when G lies inside F, the second when F lies strictly inside G, and the rest
			' when an end of one lies strictly inside the other. Example: G 0..3 and F 2..5 fail
			' the first three tests, then minZF=2 lies in (0,3), so the result is True. G 0..2 and
			' F 2..5 only touch at an end and fall through to False.
			If maxZG <= maxZF = True And minZG >= minZF = True Then
				Return True
			ElseIf maxZG > maxZF And minZG < minZF Then
				Return True
			ElseIf maxZF < maxZG And maxZF > minZG Then
				Return True
			ElseIf minZF < maxZG And minZF > minZG Then
				Return True
			ElseIf maxZG < maxZF And maxZG > minZF Then
				Return True
			ElseIf minZG < maxZF And minZG > minZF Then
				Return True
			Else
				Return False
			End If
		Else
			' Two matched pairs, a shared edge in plan, are enough here. A single shared corner
			' returns False.
			If idxF.Count > 1 Then
				Return True
			End If
		End If
		Return False
	End Function

	Public Sub importHolesonWall(ByRef f As WallModel.WallSegment, ByRef w As FEslab3D)
		' Each cut's outline is turned into global coordinates and added to w as a hole. Outlines
		' with two or fewer global points enclose no area and are skipped.
		For i = 0 To f.Cuts.Count - 1
			Dim ZZ = f.GenerateGlobalCutCoordinates(f.Cuts(i), Project)
			If ZZ.Count > 2 Then
				' There is one flag for each stage 0..Nstages. A stage with no condition (Nothing)
				' keeps the default False, so the hole is not active there.
				Dim conditions(Nstages) As Boolean
				For k = 0 To Nstages
					Dim cstage = f.Cuts(i).Outline.ReturnItemStageCondition(k)
					If cstage IsNot Nothing Then
						conditions(k) = cstage.ReturnIsActiveState(False)
					End If
				Next
				' The arrays are sized by the plan outline's point count but filled from ZZ, so ZZ
				' must hold at least that many points.
				Dim XH(f.Cuts(i).Outline.Plan.Points.Count - 1) As Double
				Dim YH(f.Cuts(i).Outline.Plan.Points.Count - 1) As Double
				Dim ZH(f.Cuts(i).Outline.Plan.Points.Count - 1) As Double
				For k = 0 To f.Cuts(i).Outline.Plan.Points.Count - 1
					XH(k) = ZZ(k).X
					YH(k) = ZZ(k).Y
					ZH(k) = ZZ(k).Z
				Next

				w.SlabHoles.Add(New FEslabHole3D(XH, YH, ZH, conditions))
			End If
		Next
	End Sub

	Public Sub calculateRinterfaceOptions(ByRef calculateSOILwallualInterface As Boolean, ByRef FIDX As WallModel.WallPerimeter, ByRef usePER As FEperimeter3D)
		' Perimeters with one or two segments cannot enclose an area. The flag is cleared and
		' usePER is left as the caller passed it.
		If FIDX.SEGS.Count = 1 Then
			calculateSOILwallualInterface = False
			Exit Sub
		ElseIf FIDX.SEGS.Count = 2 Then
			calculateSOILwallualInterface = False
			Exit Sub
		End If
		Dim PerXX As Double() = New Double(FIDX.SEGS.Count - 1) {}
		Dim PerYY As Double() = New Double(FIDX.SEGS.Count - 1) {}
		Dim PerZZ As Double() = New Double(FIDX.SEGS.Count - 1) {}
		' The start vertex of each segment becomes one corner of usePER, in segment order. Both
		' results go back to the caller through ByRef.
		For j1 = 0 To FIDX.SEGS.Count - 1
			Dim tmp = FIDX.SEGS(j1).GetStartVertexDX(Project.Nodes, Project.Connectors, True, Project)
			PerXX(j1) = tmp.X
			PerYY(j1) = tmp.Y
			PerZZ(j1) = tmp.Z
		Next
		usePER = New FEperimeter3D(PerXX, PerYY, PerZZ)
		calculateSOILwallualInterface = True
	End Sub

	Public Sub AddWallElement3DtoWallSegmentWalls(ByRef w As WallModel.WallSegment, ByRef i0 As Integer, ByRef currentstage As Integer, ByRef wallproperties As SoilCodeDefaults.SoilCodeSet, ByRef wcs As Integer, ByRef use_R_soil_interface As Boolean, ByRef G1_tags As List(Of String), ByRef wtag As String)
		If w.SEGS Is Nothing Then Exit Sub
		If w.SEGS.Count = 0 Then Exit Sub

		Dim sslab = w.GetStartVertexDX(Project.Nodes, Project.Connectors, True, Project)
		Dim eslab = w.GetEndVertexDX(Project.Nodes, Project.Connectors, True)
		' lslab normalises the in-plane direction vector. Example: start (0,0,z) and end (3,4,z)
		' give lslab 5 and direction (0.6, 0.8, 0).
		Dim lslab = Math.Sqrt((eslab.X - sslab.X) ^ 2 + (eslab.Y - sslab.Y) ^ 2 + (eslab.Z - sslab.Z) ^ 2)
		Dim slabLever As Double = 0.25 * Project.ModelProperties.cref_Slab

		'add main wall slab
		For Each sgi In w.SEGS
			Dim index As Integer = w.WallSectionIndex
			' A segment that opts out of the main section uses its own tagged section. A tag that
			' is not found (index < 0) falls back to the wall's main section.
			If sgi.UseMainWallSection = False Then
				index = WallDesign.Wall.ReturnIndexFromTag(Project.Walls, sgi.WallSectionTag)
				If index < 0 Then index = w.WallSectionIndex
			End If


			Dim ws = WallDesign.PlateGenerator.GeneratePlate3DfromWallSection(Project.Walls(index), Project.GeneralInfo, Project, "")

			' There is one activity flag for each stage from 0 to currentstage.
			Dim vf(currentstage) As Boolean
			For m = 0 To currentstage
				vf(m) = sgi.StageManager.IsActive(m)
			Next
			' The corners run start-top, end-top, end-bottom, start-bottom, so every segment spans
			' the same plan line and differs only in its own Top and Bottom.
			Dim n As New List(Of FEnode3D)
			n.Add(New FEnode3D(0, sslab.X, sslab.Y, sgi.Top, 0))
			n.Add(New FEnode3D(0, eslab.X, eslab.Y, sgi.Top, 0))
			n.Add(New FEnode3D(0, eslab.X, eslab.Y, sgi.Bottom, 0))
			n.Add(New FEnode3D(0, sslab.X, sslab.Y, sgi.Bottom, 0))
			' The new tag is written back to the segment. Later getComponent lookups by segment
			' tag, as in AddWallElementSideConnections, can then find this shell.
			If sgi.Tag = "" Then sgi.Tag = WallModel.WallSegment2.GetNextTag()
			walls.Add(New FEslab3D(sgi.Tag,
									  n, ws.Depth,
								 ws, slabLever, vf, True,
						   {0.0, 0.0, 1.0},
								{(eslab.X - sslab.X) / lslab, (eslab.Y - sslab.Y) / lslab, 0.0}))
			' With the soil interface on, the segment tag is also collected in the caller's
			' G1_tags.
			If use_R_soil_interface = True Then
				walls.Last.Use_R_soil_interface(wtag)
				G1_tags.Add(sgi.Tag)
			End If
			' The shell's mesh order is renumbered before area loads are imported onto it.
			walls.Last.renumberSurfaceMeshOrder()
			ImportAreaLoadsToMainWallSegment(w, walls(walls.Count - 1), Nstages, wallproperties, wcs)
		Next

	End Sub

	Public Sub AddWallElementSideConnections(ByRef w As WallModel.WallSegment, ByRef x As WallModel.WallSegment, ByRef KK As Double, ByRef currentstage As Integer)
		' For each segment of w, the candidates are the indices of overlapping x segments, plus -1
		' when the segment overlaps x's start elevations. The -1 stands for x itself. Each
		' candidate that resolves to an FE shell gets a type-2 connection. The three slots that
		' the other overload fills from StiffnessX/Y/Z get 1e12 here, and the three rotational
		' slots get KK.
		For Each slabX In w.SEGS
			Dim idxL = slabX.ListOfOverlapItems(x.SEGS)
			' These elevations depend only on x and currentstage, so they are the same for every
			' slabX.
			Dim toppX As Double = x.GetTopElevationStart(Project, currentstage)
			Dim botpX As Double = x.GetBottomElevationStart(Project, currentstage)
			If slabX.ElementsOverlapSides(toppX, botpX) = True Then
				idxL.Add(-1)
			End If
			' The shell must already exist under the segment tag, so the walls must be imported
			' before side connections. A segment without a shell is skipped.
			Dim slabdx = CType(getComponent(slabX.Tag), FEslab3D)
			'gia kathe segment walls
			If idxL.Count > 0 AndAlso slabdx IsNot Nothing Then
				For Each Sj In idxL
					Dim Wtag As String = ""
					If Sj < 0 Then
						Wtag = x.Tag
					Else
						Wtag = x.SEGS(Sj).Tag
					End If
					' Empty tags and tags that do not resolve to an FE shell produce no
					' connection.
					If Wtag <> "" AndAlso CType(getComponent(Wtag), FEslab3D) IsNot Nothing Then
						slabdx.addSlabToSlabConnection(Wtag,
																	 2, 1000000000000.0, 1000000000000.0, 1000000000000.0,
																	KK, KK, KK)
					End If
				Next
			End If
		Next
	End Sub

	''' <summary>
	''' Same matching as the overload above, but the six stiffness values come from correlationPar.
	''' </summary>
	Public Sub AddWallElementSideConnections(ByRef w As WallModel.WallSegment, ByRef x As WallModel.WallSegment, ByRef correlationPar As WallModel.Connection, ByRef currentstage As Integer)
		For Each slabX In w.SEGS
			Dim idxL = slabX.ListOfOverlapItems(x.SEGS)
			Dim toppX As Double = x.GetTopElevationStart(Project, currentstage)
			Dim botpX As Double = x.GetBottomElevationStart(Project, currentstage)
			If slabX.ElementsOverlapSides(toppX, botpX) = True Then
				idxL.Add(-1)
			End If
			Dim slabdx = CType(getComponent(slabX.Tag), FEslab3D)
			'gia kathe segment walls
			If idxL.Count > 0 AndAlso slabdx IsNot Nothing Then
				For Each Sj In idxL
					Dim Wtag As String = ""
					If Sj < 0 Then
						Wtag = x.Tag
					Else
						Wtag = x.SEGS(Sj).Tag
					End If
					If Wtag <> "" AndAlso CType(getComponent(Wtag), FEslab3D) IsNot Nothing Then
						slabdx.addSlabToSlabConnection(Wtag,
																   2, correlationPar.StiffnessX, correlationPar.StiffnessY, correlationPar.StiffnessZ,
																  correlationPar.KxROT, correlationPar.kyROT, correlationPar.KzROT)
					End If
				Next
			End If
		Next
	End Sub


	Public Sub ImportBasementWalls(ByRef currentstage As Integer)
		If Project.BasementWalls Is Nothing Then Exit Sub
		If Project.BasementWalls.Count = 0 Then Exit Sub
		'Add Wall slabs
		Dim g1W_Tags As New List(Of String)

		Dim bwW_indices As New List(Of Integer)
		Dim bwW_items As New List(Of BasementWallModule.BasementWall)
		' Explicit-mode walls become four-node shells here. Every other wall is delegated to
		' ImportBasementWallConnectedToSlabs.
		For Each mybasementWall In Project.BasementWalls
			'is FREE NODE
			If mybasementWall.ConnectionTypeGeneral = BasementWallModule.BasementWall.ModeExplicit Then
				' The corners run start-base, start-top, end-top, end-base.
				Dim ext1fr As New List(Of FEnode3D)
				ext1fr.Add(New FEnode3D(0, mybasementWall.StartNode.X, mybasementWall.StartNode.Y, mybasementWall.ZBASE, 0))
				ext1fr.Add(New FEnode3D(0, mybasementWall.StartNode.X, mybasementWall.StartNode.Y, mybasementWall.TopElevation, 0))
				ext1fr.Add(New FEnode3D(0, mybasementWall.EndNode.X, mybasementWall.EndNode.Y, mybasementWall.TopElevation, 0))
				ext1fr.Add(New FEnode3D(0, mybasementWall.EndNode.X, mybasementWall.EndNode.Y, mybasementWall.ZBASE, 0))
				' There is one activity flag for each stage 0..MaxNumberOfStages.
				Dim startendvf(Project.MaxNumberOfStages()) As Boolean
				For j = 0 To Project.MaxNumberOfStages()
					startendvf(j) = mybasementWall.IsActive(j)
				Next

				' The plate uses the wall thickness with the project's first concrete material.
				Dim ws = WallDesign.PlateGenerator.GeneratePlateFromThicknessAndMaterial(mybasementWall.THICK, Project.Concrete(0), Project.GeneralInfo)
				' The plan length normalises the direction vector. Example: start (0,0) and end
				' (6,8) give 10 and (0.6, 0.8, 0).
				Dim slabLength = GeometryHelpers.Node_DistancePlan(mybasementWall.StartNode, mybasementWall.EndNode)
				Dim slabLever = 0.25 * Project.ModelProperties.cref_Slab
				walls.Add(New FEslab3D(mybasementWall.TAG, ext1fr, ws.Depth,
										  ws, slabLever, startendvf, False,
										  {0.0, 0.0, 1.0}, {(mybasementWall.EndNode.X - mybasementWall.StartNode.X) / slabLength, (mybasementWall.EndNode.Y - mybasementWall.StartNode.Y) / slabLength, 0.0}))
				' The shell index and its source wall are stored at the same position in two
				' parallel lists. The second loop reads them back in pairs.
				bwW_indices.Add(walls.Count - 1)
				bwW_items.Add(mybasementWall)
			Else
				Call ImportBasementWallConnectedToSlabs(mybasementWall, Nstages, currentstage)
			End If
		Next

		' Connections are added only after every explicit wall is in walls. The tag list g1W_Tags
		' is shared across all walls and all four connectors, so each pair is connected once.
		For i1 = 0 To bwW_indices.Count - 1
			Dim bw = bwW_items(i1)
			Dim md = walls(bwW_indices(i1))
			BasementWallAddConnection(md, g1W_Tags, bw.ConnectionBot)
			BasementWallAddConnection(md, g1W_Tags, bw.ConnectionStart)
			BasementWallAddConnection(md, g1W_Tags, bw.ConnectionTop)
			BasementWallAddConnection(md, g1W_Tags, bw.ConnectionEnd)
		Next
	End Sub

	Public Sub BasementWallAddConnection(ByRef j6 As FEslab3D, ByRef g1W_Tags As List(Of String), ByRef shc As ConnectorModule.Connector)
		' This is the value for the three rotational slots of the connection. The other three
		' slots get 1e12.
		Dim BWslabKONNECT As Double = 0.25
		Try
			Dim O1 = CType(shc.ReturnConnectedItem(Project), BasementWallModule.BasementWall)
			If O1 IsNot Nothing Then
				' Keys are stored in both orders. Example: ItemName "W1" and O1.TAG "W2" give
				' "W1:Slab:W2" and "W2:Slab:W1", so the later W2-to-W1 request is skipped.
				Dim key1 = shc.ItemName & ":Slab:" & O1.TAG
				Dim key2 = O1.TAG & ":Slab:" & shc.ItemName
				If g1W_Tags.Contains(key1) = False And g1W_Tags.Contains(key2) = False Then
					g1W_Tags.Add(key1)
					g1W_Tags.Add(key2)
					' Any exception in this block, including a connected item that cannot be cast
					' to BasementWall, is caught. No connection is added in that case.
					j6.addSlabToSlabConnection(O1.TAG,
										  0, 1000000000000.0, 1000000000000.0, 1000000000000.0,
										  BWslabKONNECT, BWslabKONNECT, BWslabKONNECT)
				End If
			End If
		Catch ex As Exception

		End Try
	End Sub
End Class
