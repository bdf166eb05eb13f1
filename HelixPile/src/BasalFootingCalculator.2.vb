Partial Friend Module BasalFootingCalculator

	''' <summary>
	''' Basal Side (For lining or heave FS)
	''' </summary>
	Public Function Calculate_BasalFSIndex_Basic(ByRef Vertic_i As Integer, ByRef bVerSect As WallAnalysis.WallSolver, ByVal GridSize As BoringHelpers.Boring, ByRef MyStratB As StageListHelpers.StageSettings, ByRef MyStratW As StageListHelpers.StageSettings, ByRef MyRoadSect As FlowBoundaryHelpers.AnalysisOptions, ByRef PS As ProjectInfoHelper.ProjectInfo2, ByRef Hyd As List(Of EarthPressure.SoilLayer2), ByRef SRF As SoilCodeDefaults.SoilCodeSet, ByRef SFP As SummaryTableBuilder.DesignSection, ByRef Estimated_MCm As Double, ByRef OutOfPlanePSIFecorrection As Boolean, ByRef SoilNumber As String, ByRef SoilName As String, ByRef summation As Boolean, ByRef SumContr As FormulaFormatting.FractionBuilder, ByRef CurrentSlice As WallAnalysis.RetainingWall, ByRef SlopeCoord As CountryLookup.ProjectModel, ByRef Ind As Integer) As Double
		' cmed, ffic and ELcmed are parallel arrays that always grow together through ReDim
		' Preserve, so index cont_index in each one describes the same sample: a cohesion value, a
		' friction value that is later passed to Math.Tan, and the elevation where it was taken.
		Dim cmed() As Double
		Dim ffic() As Double
		Dim ELcmed() As Double
		Dim Shallowur As Double
		' Gets -1 when the last vertex of the left surface is higher than the first vertex of the
		' right surface, and 1 when it is lower. Otherwise it stays 0, which the code treats like
		' -1 in the spring and geometry choices. No slice is built for 0, though.
		Dim Side_that_is_out_of_Plane As Integer
		Dim zw_lx As Double
		Dim zw_rx As Double
		Dim cb As Double
		Dim cw As Double
		Dim FsUltimate As Double
		Dim LiningFs As Double
		Dim SVEfinal As Double
		Dim B_index As Double
		Dim PermanentSupportIsNearBase As Integer
		Dim NegUsside As SlopeStability2.SlipPoint
		Dim NegLsside As SlopeStability2.SlipPoint

		' The equivalent boring at the wall x is generated before any soil lookup below, so this
		' step comes first in the call order.
		If OutOfPlanePSIFecorrection Then
			SFP.SurfaceLines(0).GenerateEquivalentBoringAtX(Vertic_i, bVerSect.RES.x, SFP, GridSize, Hyd, SlopeCoord)
		End If
		Dim cntr As Integer
		Dim bVert_max As Integer
		Dim zwmax As Double
		Dim zwmin As Double
		Dim Pore_V As Double
		Dim lwz As Double
		Dim FSbasal_index As Double = BinaryResources.GetDouble(3)
		' A value of -1 means no sample has been collected. Otherwise it holds the last valid
		' index of the three sample arrays.
		Dim cont_index As Integer = -1
		' Fills zw_lx and zw_rx by reference with the water levels on each side at the wall x.
		' Each SVE call below passes the one for its own side.
		MyStratB.GetLeftRightWaterElev(zw_lx, zw_rx, bVerSect.RES.x)
		' lwz is the level difference across the wall, measured between the left surface's last
		' vertex and the right surface's first vertex. For example, levels of 10.0 and 6.5 give
		' zwmax 10.0, zwmin 6.5 and lwz 3.5. After this, zwmax and zwmin are reused as a running
		' depth, a step size and running sums.
		bVert_max = MyStratB.LeftSurface.GetUpperBound(0)
		zwmax = Math.Max(MyStratB.LeftSurface(bVert_max).Y, MyStratB.RightSurface(0).Y)
		zwmin = Math.Min(MyStratB.LeftSurface(bVert_max).Y, MyStratB.RightSurface(0).Y)
		lwz = zwmax - zwmin
		Dim BasalBaseU As Double
		Dim MySoil As New EarthPressure.SoilLayer2(False)
		Dim SVE_Begin_Basal As Integer
		Dim Y_w_lx_base As Double
		Dim Y_w_rx_base As Double
		Dim xzeroligne As Double
		Dim yzeroligne As Double
		Dim G_Side As Double
		Dim L_Side As Double
		' The full calculation runs only when the level difference exceeds the resource-8
		' threshold. Otherwise control goes to the branch at the end, which returns the
		' resource-86 value without any sampling.
		If lwz > BinaryResources.GetDouble(8) Then
			If MyStratB.LeftSurface(bVert_max).Y > MyStratB.RightSurface(0).Y Then
				Side_that_is_out_of_Plane = -1
			ElseIf MyStratB.LeftSurface(bVert_max).Y < MyStratB.RightSurface(0).Y Then
				Side_that_is_out_of_Plane = 1
			End If
			' The summation flag controls only the report lines added to SumContr. It never
			' changes a computed value.
			If summation Then
				SumContr.Add_SimpleText(TextDecoder.Decode("", 60233))
				SumContr.Add_SimpleText(TextDecoder.Decode("", 60185) & MyStratB.Name)
				SumContr.Add_SimpleEqual(TextDecoder.Decode("", 61967), TextDecoder.Decode("", 63087), CStr(Math.Round(lwz, 3)), PS.Panel & TextDecoder.Decode("", 63271))
				SumContr.Add_SimpleText(TextDecoder.Decode("", 59121))
			End If
			' Without soil zones, each node takes its c and e values from one spring side only,
			' chosen by the sign of the side indicator. With zones, both sides are combined with
			' the resource-17 factor.
			If SFP.SoilZones.Count = 0 Then
				' The loop walks down the nodes from bb(Vertic_i) to NodeCount inclusive, and
				' zwmax becomes the depth below the start node. It stops once that depth reaches
				' lwz. For example, a start elevation of 4.0 and a node at 0.5 give depth 3.5,
				' which with lwz 3.5 records that node and ends the loop.
				For cntr = bVerSect.RES.bb(Vertic_i) To bVerSect.NodeCount()
					zwmax = bVerSect.RES.EL(bVerSect.RES.bb(Vertic_i)) - bVerSect.RES.EL(cntr)
					MySoil = UnitConversions.SoilAt_XYZ(Vertic_i, bVerSect.RES.x, bVerSect.RES.EL(cntr), MyStratB, GridSize, CurrentSlice, Hyd, SRF, False, SFP, False, False, False, SlopeCoord.Slabs, SlopeCoord, BinaryResources.GetDouble(8))
					' A node with SoilType 5 ends the scan. If its depth equals the resource-8
					' value and nothing has been collected yet, the function returns the
					' resource-86 value at once. If the depth matches and samples already exist,
					' the scan stops without recording this node. Otherwise the node is recorded
					' and then the scan stops.
					If MySoil.SoilType <> 5 Then
						cont_index = cont_index + 1
						ReDim Preserve cmed(cont_index)
						ReDim Preserve ffic(cont_index)
						ReDim Preserve ELcmed(cont_index)
						' Side 0 or -1 reads ActiveSpringsA and side 1 reads PassiveSpringsA. Both
						' are taken at node cntr and column Vertic_i.
						If Side_that_is_out_of_Plane <= 0 Then
							cmed(cont_index) = bVerSect.ActiveSpringsA(cntr).c(Vertic_i)
							ffic(cont_index) = bVerSect.ActiveSpringsA(cntr).e(Vertic_i)
						Else
							cmed(cont_index) = bVerSect.PassiveSpringsA(cntr).c(Vertic_i)
							ffic(cont_index) = bVerSect.PassiveSpringsA(cntr).e(Vertic_i)
						End If
						ELcmed(cont_index) = bVerSect.RES.EL(cntr)
					Else
						If zwmax = BinaryResources.GetDouble(8) Then
							If cmed Is Nothing Then
								FSbasal_index = BinaryResources.GetDouble(86)
								If summation Then
									SumContr.Add_SimpleEqual(TextDecoder.Decode("", 60079), TextDecoder.Decode("", 59363), TextDecoder.Decode("", 61419), TextDecoder.Decode("", 62667))
								End If
								GoTo myexit
							End If
							Exit For
						Else
							cont_index = cont_index + 1
							ReDim Preserve cmed(cont_index)
							ReDim Preserve ffic(cont_index)
							ReDim Preserve ELcmed(cont_index)
							If Side_that_is_out_of_Plane <= 0 Then
								cmed(cont_index) = bVerSect.ActiveSpringsA(cntr).c(Vertic_i)
								ffic(cont_index) = bVerSect.ActiveSpringsA(cntr).e(Vertic_i)
							Else
								cmed(cont_index) = bVerSect.PassiveSpringsA(cntr).c(Vertic_i)
								ffic(cont_index) = bVerSect.PassiveSpringsA(cntr).e(Vertic_i)
							End If
							ELcmed(cont_index) = bVerSect.RES.EL(cntr)
						End If
						Exit For
					End If
					If zwmax >= lwz Then Exit For
				Next cntr
			Else
				'average
				For cntr = bVerSect.RES.bb(Vertic_i) To bVerSect.NodeCount()
					zwmax = bVerSect.RES.EL(bVerSect.RES.bb(Vertic_i)) - bVerSect.RES.EL(cntr)
					If Side_that_is_out_of_Plane <= 0 Then
						MySoil = UnitConversions.SoilAt_XYZ(Vertic_i, bVerSect.RES.x, bVerSect.RES.EL(cntr), MyStratB, GridSize, CurrentSlice, Hyd, SRF, False, SFP, False, False, False, SlopeCoord.Slabs, SlopeCoord, BinaryResources.GetDouble(8))
					Else
						MySoil = UnitConversions.SoilAt_XYZ(Vertic_i, MyStratB.RightSurface(0).X, bVerSect.RES.EL(cntr), MyStratB, GridSize, CurrentSlice, Hyd, SRF, False, SFP, False, False, False, SlopeCoord.Slabs, SlopeCoord, BinaryResources.GetDouble(8))
					End If
					If MySoil.SoilType <> 5 Then
						cont_index = cont_index + 1
						ReDim Preserve cmed(cont_index)
						ReDim Preserve ffic(cont_index)
						ReDim Preserve ELcmed(cont_index)
						cmed(cont_index) = BinaryResources.GetDouble(17) * (bVerSect.ActiveSpringsA(cntr).c(Vertic_i) + bVerSect.PassiveSpringsA(cntr).c(Vertic_i))
						ffic(cont_index) = BinaryResources.GetDouble(17) * (bVerSect.ActiveSpringsA(cntr).e(Vertic_i) + bVerSect.PassiveSpringsA(cntr).e(Vertic_i))
						ELcmed(cont_index) = bVerSect.RES.EL(cntr)
					Else
						If zwmax = BinaryResources.GetDouble(8) Then
							If cmed Is Nothing Then
								FSbasal_index = BinaryResources.GetDouble(86)
								If summation Then
									SumContr.Add_SimpleEqual(TextDecoder.Decode("", 60079), TextDecoder.Decode("", 59363), TextDecoder.Decode("", 61419), TextDecoder.Decode("", 62667))
								End If
								GoTo myexit
							End If
							Exit For
						Else
							cont_index = cont_index + 1
							ReDim Preserve cmed(cont_index)
							ReDim Preserve ffic(cont_index)
							ReDim Preserve ELcmed(cont_index)
							cmed(cont_index) = BinaryResources.GetDouble(17) * (bVerSect.ActiveSpringsA(cntr).c(Vertic_i) + bVerSect.PassiveSpringsA(cntr).c(Vertic_i))
							ffic(cont_index) = BinaryResources.GetDouble(17) * (bVerSect.ActiveSpringsA(cntr).e(Vertic_i) + bVerSect.PassiveSpringsA(cntr).e(Vertic_i))
							ELcmed(cont_index) = bVerSect.RES.EL(cntr)
						End If
						Exit For
					End If
					If zwmax >= lwz Then Exit For
				Next cntr
			End If
			' Estimated_MCm is passed back by reference as the depth reached. It is set again at
			' columnEnd once any extension below has run.
			Estimated_MCm = zwmax
			' The nodes ran out or a type-5 node stopped the scan before depth lwz was reached. In
			' that case sampling continues below the nodes, using the spacing of the last two
			' nodes, rounded to 5 decimals, as the step.
			If zwmax < lwz Then
				If summation Then
					SumContr.Add_SimpleText(TextDecoder.Decode("", 59164))
				End If
				zwmin = bVerSect.RES.EL(bVerSect.NodeCount() - 1) - bVerSect.RES.EL(bVerSect.NodeCount())
				zwmin = Math.Round(zwmin, 5)
				' Each step samples the soil directly at elevation EL(0) - lwz - zwmax, rather
				' than reading spring values. A type-5 soil jumps to columnEnd and keeps the depth
				' that includes this step.
				Do While zwmax < lwz
					' A step at or below the resource-8 value could never advance the depth, so
					' the function exits and returns the initial resource-3 value.
					If zwmin <= BinaryResources.GetDouble(8) Then GoTo myexit
					zwmax = zwmax + zwmin
					Pore_V = bVerSect.RES.EL(0) - lwz - zwmax
					MySoil = UnitConversions.SoilAt_XYZ(Vertic_i, bVerSect.RES.x, Pore_V, MyStratB, GridSize, CurrentSlice, Hyd, SRF, False, SFP, False, False, False, SlopeCoord.Slabs, SlopeCoord, BinaryResources.GetDouble(8))
					If MySoil.SoilType = 5 Then GoTo columnEnd
					cont_index = cont_index + 1
					ReDim Preserve cmed(cont_index)
					ReDim Preserve ffic(cont_index)
					ReDim Preserve ELcmed(cont_index)
					' The cohesion is converted according to the unit system: system 1 divides by
					' the resource-86 value, and system 2 and above multiply by PS.Offset. Any
					' other value leaves the new entry at the Double default of zero.
					Select Case PS.UnitSystem
						Case 1
							cmed(cont_index) = MySoil.Cohesion / BinaryResources.GetDouble(86)
						Case Is >= 2
							cmed(cont_index) = MySoil.Cohesion * PS.Offset
					End Select
					' The friction angle is scaled by the ratio of resources 10 and 90. This puts
					' it in the same form as the spring e values, which are later fed to Math.Tan.
					ffic(cont_index) = MySoil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
					ELcmed(cont_index) = Pore_V
				Loop
				' The loop exits one step past lwz, so that step is removed. For example, with a
				' step of 0.5 and lwz 3.2, zwmax goes from 3.0 to 3.5, the loop ends, and zwmax
				' returns to 3.0.
				zwmax = zwmax - zwmin
			End If
columnEnd:
			Estimated_MCm = zwmax
			' The left and right base x positions are the wall's left face and its right face at X
			' + WallWidth. For a tie-rod wall they are the extreme tie-rod node x values of wall
			' Ind instead.
			Y_w_lx_base = CurrentSlice.X
			Y_w_rx_base = CurrentSlice.X + CurrentSlice.WallWidth()
			If CurrentSlice.UseRT_Wall Then
				Y_w_lx_base = GeometryHelpers.Array_FindMin(SFP.Walls(Ind).TieRods.NodeX)
				Y_w_rx_base = GeometryHelpers.Array_FindMax(SFP.Walls(Ind).TieRods.NodeX)
			End If
			' The samples are averaged into a shear resistance. When there is more than one
			' sample, index 0 is skipped. Each remaining sample adds its cmed value and, for each
			' side, the resource-17 factor times SVE times tan(ffic). zwmax, Pore_V and zwmin are
			' reset here to serve as the sums and the pore value.
			If cont_index >= 0 Then
				zwmax = BinaryResources.GetDouble(8)
				Pore_V = BinaryResources.GetDouble(8)
				zwmin = BinaryResources.GetDouble(8)
				If cont_index = 0 Then
					SVE_Begin_Basal = 0
				Else
					SVE_Begin_Basal = 1
				End If
				' A vertical wall evaluates SVE at the two base x positions. An inclined wall uses
				' G_Side and L_Side, which are projected along BetaWall down to WallBottomActive.
				If Not CurrentSlice.WallIsInclined Then
					For cntr = SVE_Begin_Basal To cont_index
						zwmax = zwmax + cmed(cntr)
						Pore_V = FlowBoundaryHelpers.Water_UatXYZ(Vertic_i, MyRoadSect, CurrentSlice, MyStratB, MyStratW, Y_w_lx_base, ELcmed(cntr), BinaryResources.GetDouble(8), PS.UnitSystem, PS, SFP, bVerSect, SlopeCoord)
						BasalBaseU = SurfaceCalculations.SVE(SlopeCoord.Slabs, Vertic_i, Y_w_lx_base, ELcmed(cntr), zw_lx, Pore_V, MyStratB, GridSize, CurrentSlice, True, PS.UnitSystem, Hyd, SFP, True, False, SRF, True, SlopeCoord)
						zwmin = zwmin + BinaryResources.GetDouble(17) * BasalBaseU * Math.Tan(ffic(cntr))
						Pore_V = FlowBoundaryHelpers.Water_UatXYZ(Vertic_i, MyRoadSect, CurrentSlice, MyStratB, MyStratW, Y_w_rx_base, ELcmed(cntr), BinaryResources.GetDouble(8), PS.UnitSystem, PS, SFP, bVerSect, SlopeCoord)
						BasalBaseU = SurfaceCalculations.SVE(SlopeCoord.Slabs, Vertic_i, Y_w_rx_base, ELcmed(cntr), zw_rx, Pore_V, MyStratB, GridSize, CurrentSlice, True, PS.UnitSystem, Hyd, SFP, True, False, SRF, True, SlopeCoord)
						zwmin = zwmin + BinaryResources.GetDouble(17) * BasalBaseU * Math.Tan(ffic(cntr))
					Next
				Else
					If Side_that_is_out_of_Plane <= 0 Then
						' When BetaWall is at or above the threshold, the right point moves right
						' by (right surface Y - WallBottomActive) times tan(beta). For example,
						' 6.0 minus 2.0 at 10 degrees gives about 0.705. Otherwise the left point
						' moves left by (left surface elevation - WallBottomActive) times
						' tan|beta|.
						If CurrentSlice.BetaWall >= BinaryResources.GetDouble(8) Then
							G_Side = Math.Min(CurrentSlice.X, MyStratB.GetSurfaceELleftX())
							L_Side = MyStratB.RightSurface(0).X + (MyStratB.RightSurface(0).Y - MyStratB.WallBottomActive) * Math.Tan(GeometryHelpers.ToRadians(CurrentSlice.BetaWall))
						Else
							G_Side = Math.Min(CurrentSlice.X, MyStratB.GetSurfaceELleftX()) - (MyStratB.GetSurfaceELleft() - MyStratB.WallBottomActive) * Math.Tan(Math.Abs(GeometryHelpers.ToRadians(CurrentSlice.BetaWall)))
							L_Side = MyStratB.RightSurface(0).X
						End If
					Else
						If CurrentSlice.BetaWall >= BinaryResources.GetDouble(8) Then
							G_Side = Math.Min(CurrentSlice.X, MyStratB.GetSurfaceELleftX())
							L_Side = MyStratB.RightSurface(0).X + (MyStratB.RightSurface(0).Y - MyStratB.WallBottomActive) * Math.Tan(GeometryHelpers.ToRadians(CurrentSlice.BetaWall))
						Else
							G_Side = Math.Min(CurrentSlice.X, MyStratB.GetSurfaceELleftX()) - (MyStratB.GetSurfaceELleft() - MyStratB.WallBottomActive) * Math.Tan(Math.Abs(GeometryHelpers.ToRadians(CurrentSlice.BetaWall)))
							L_Side = MyStratB.RightSurface(0).X
						End If
					End If

					For cntr = SVE_Begin_Basal To cont_index
						zwmax = zwmax + cmed(cntr)
						Pore_V = FlowBoundaryHelpers.Water_UatXYZ(Vertic_i, MyRoadSect, CurrentSlice, MyStratB, MyStratW, G_Side, ELcmed(cntr), BinaryResources.GetDouble(8), PS.UnitSystem, PS, SFP, bVerSect, SlopeCoord)
						BasalBaseU = SurfaceCalculations.SVE(SlopeCoord.Slabs, Vertic_i, G_Side, ELcmed(cntr), zw_lx, Pore_V, MyStratB, GridSize, CurrentSlice, True, PS.UnitSystem, Hyd, SFP, True, False, SRF, True, SlopeCoord)
						zwmin = zwmin + BinaryResources.GetDouble(17) * BasalBaseU * Math.Tan(ffic(cntr))
						Pore_V = FlowBoundaryHelpers.Water_UatXYZ(Vertic_i, MyRoadSect, CurrentSlice, MyStratB, MyStratW, L_Side, ELcmed(cntr), BinaryResources.GetDouble(8), PS.UnitSystem, PS, SFP, bVerSect, SlopeCoord)
						BasalBaseU = SurfaceCalculations.SVE(SlopeCoord.Slabs, Vertic_i, L_Side, ELcmed(cntr), zw_rx, Pore_V, MyStratB, GridSize, CurrentSlice, True, PS.UnitSystem, Hyd, SFP, True, False, SRF, True, SlopeCoord)
						zwmin = zwmin + BinaryResources.GetDouble(17) * BasalBaseU * Math.Tan(ffic(cntr))
					Next
				End If
				' The cohesion sum plus the friction sum is divided by the number of samples used.
				' For example, cont_index 3 with the first sample skipped divides by 3.
				Shallowur = (zwmax + zwmin) / (cont_index + 1 - SVE_Begin_Basal)
			Else
				' This value does not last, because the cont_index = -1 test below replaces it
				' with the resource-86 value.
				FSbasal_index = BinaryResources.GetDouble(8)
			End If
			If summation Then
				SumContr.Add_SimpleText(TextDecoder.Decode("", 62133))
				SumContr.Add_ThreeParameterMerge(TextDecoder.Decode("", 58986), TextDecoder.Decode("", 59669), TextDecoder.Decode("", 59991), TextDecoder.Decode("", 58841), "", TextDecoder.Decode("", 63360), "", GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61927), "", "", TextDecoder.Decode("", 62473) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62497), "", "", "", CStr(Math.Round(Shallowur, 3)), PS.Grade)
			End If
			' With samples present, a single-slice SlopeAnalysis is built on the higher side. Its
			' width is the resource-2 factor times lwz, its base is at WallBottomActive, and its
			' heads are taken from the general surface at both edges. When the side indicator is 0
			' neither branch runs, so the three SVE results, B_index, cb and cw stay zero.
			If cont_index = -1 Then
				FSbasal_index = BinaryResources.GetDouble(86)
			Else
				Dim MyMacro As New SlopeStability2.SlopeAnalysis
				If Side_that_is_out_of_Plane = -1 Then
					MyMacro.Slices = New SlopeStability2.Slice(0) {}
					MyMacro.Slices(0) = New SlopeStability2.Slice(0)
					MyMacro.SetOutOfPlane3Dlimits(Vertic_i, CurrentSlice, SFP, SFP.Supports(0), SlopeCoord)
					xzeroligne = MyMacro.BottomElevation
					yzeroligne = MyMacro.CenterY
					' For side -1 the slice extends leftward from the wall x. For example, lwz 3.5
					' gives a width of 3.5 times the resource-2 factor.
					MyMacro.Slices(0).LeftX = bVerSect.RES.x - BinaryResources.GetDouble(2) * lwz
					MyMacro.Slices(0).RightX = bVerSect.RES.x
					MyMacro.Slices(0).LeftHead = SurfaceCalculations.Y_SurfaceGeneral(Vertic_i, MyMacro.Slices(0).LeftX, SFP, SlopeCoord)
					MyMacro.Slices(0).RightHead = SurfaceCalculations.Y_SurfaceGeneral(Vertic_i, MyMacro.Slices(0).RightX, SFP, SlopeCoord)
					MyMacro.Slices(0).BottomLeftY = MyStratB.WallBottomActive
					MyMacro.Slices(0).BottomLevel = MyStratB.WallBottomActive
					MyMacro.Qy_Slice(Vertic_i, xzeroligne, yzeroligne, MyMacro, SFP.Supports(0), SFP, SRF, MyStratB.DR_Side, PermanentSupportIsNearBase, False, BinaryResources.GetDouble(9), False, NegUsside, SlopeCoord)
					' B_index is the slice's bottom water force divided by the slice width, which
					' gives a force per unit width.
					B_index = MyMacro.Slices(0).BottomWaterForce / (BinaryResources.GetDouble(2) * lwz)
					FsUltimate = SurfaceCalculations.SVE(SlopeCoord.Slabs, Vertic_i, bVerSect.RES.x, ELcmed(0), zw_lx, BinaryResources.GetDouble(8), MyStratB, GridSize, CurrentSlice, True, PS.UnitSystem, Hyd, SFP, False, False, SRF, True, SlopeCoord)
					LiningFs = SurfaceCalculations.SVE(SlopeCoord.Slabs, Vertic_i, bVerSect.RES.x - BinaryResources.GetDouble(17) * Math.Abs(lwz), ELcmed(0), zw_lx, BinaryResources.GetDouble(8), MyStratB, GridSize, CurrentSlice, True, PS.UnitSystem, Hyd, SFP, False, False, SRF, True, SlopeCoord)
					SVEfinal = SurfaceCalculations.SVE(SlopeCoord.Slabs, Vertic_i, bVerSect.RES.x - Math.Abs(lwz), ELcmed(0), zw_lx, BinaryResources.GetDouble(8), MyStratB, GridSize, CurrentSlice, True, PS.UnitSystem, Hyd, SFP, False, False, SRF, True, SlopeCoord)
					cb = bVerSect.WaterPressureP(bVerSect.RES.bb(Vertic_i), Vertic_i)
					cw = bVerSect.ResultsRa(bVerSect.RES.bb(Vertic_i), Vertic_i)
				ElseIf Side_that_is_out_of_Plane = 1 Then
					MyMacro.Slices = New SlopeStability2.Slice(0) {}
					MyMacro.Slices(0) = New SlopeStability2.Slice(0)
					MyMacro.SetOutOfPlane3Dlimits(Vertic_i, CurrentSlice, SFP, SFP.Supports(0), SlopeCoord)
					xzeroligne = MyMacro.BottomElevation
					yzeroligne = MyMacro.CenterY
					MyMacro.Slices(0).LeftX = MyStratB.RightSurface(0).X
					MyMacro.Slices(0).RightX = MyStratB.RightSurface(0).X + BinaryResources.GetDouble(2) * lwz
					MyMacro.Slices(0).LeftHead = SurfaceCalculations.Y_SurfaceGeneral(Vertic_i, MyMacro.Slices(0).LeftX, SFP, SlopeCoord)
					MyMacro.Slices(0).RightHead = SurfaceCalculations.Y_SurfaceGeneral(Vertic_i, MyMacro.Slices(0).RightX, SFP, SlopeCoord)
					MyMacro.Slices(0).BottomLeftY = MyStratB.WallBottomActive
					MyMacro.Slices(0).BottomLevel = MyStratB.WallBottomActive
					MyMacro.Qy_Slice(Vertic_i, xzeroligne, yzeroligne, MyMacro, SFP.Supports(0), SFP, SRF, MyStratB.DR_Side, PermanentSupportIsNearBase, False, BinaryResources.GetDouble(9), False, NegLsside, SlopeCoord)
					B_index = MyMacro.Slices(0).BottomWaterForce / (BinaryResources.GetDouble(2) * lwz)
					FsUltimate = SurfaceCalculations.SVE(SlopeCoord.Slabs, Vertic_i, CurrentSlice.X + CurrentSlice.WallWidth(), ELcmed(0), zw_rx, BinaryResources.GetDouble(8), MyStratB, GridSize, CurrentSlice, True, PS.UnitSystem, Hyd, SFP, False, False, SRF, True, SlopeCoord)
					LiningFs = SurfaceCalculations.SVE(SlopeCoord.Slabs, Vertic_i, CurrentSlice.X + CurrentSlice.WallWidth() + BinaryResources.GetDouble(17) * Math.Abs(lwz), ELcmed(0), zw_rx, BinaryResources.GetDouble(8), MyStratB, GridSize, CurrentSlice, True, PS.UnitSystem, Hyd, SFP, False, False, SRF, True, SlopeCoord)
					SVEfinal = SurfaceCalculations.SVE(SlopeCoord.Slabs, Vertic_i, CurrentSlice.X + CurrentSlice.WallWidth() + Math.Abs(lwz), ELcmed(0), zw_rx, BinaryResources.GetDouble(8), MyStratB, GridSize, CurrentSlice, True, PS.UnitSystem, Hyd, SFP, False, False, SRF, True, SlopeCoord)
					cb = bVerSect.WaterPressureO(bVerSect.RES.bb(Vertic_i), Vertic_i)
					cw = bVerSect.AtRestV(bVerSect.RES.bb(Vertic_i), Vertic_i)
				End If

				' Pore_V is reused to hold the combined SVE of the three points, divided by the
				' resource-43 value. It becomes the driving term of the ratio below.
				Pore_V = (FsUltimate + LiningFs + SVEfinal) / BinaryResources.GetDouble(43)
				If summation Then
					SumContr.Add_SimpleText(TextDecoder.Decode("", 58371))
					SumContr.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58089), CStr(Math.Round(FsUltimate, 3)), PS.Grade)
					SumContr.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60391), CStr(Math.Round(LiningFs, 3)), PS.Grade)
					SumContr.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58892), CStr(Math.Round(SVEfinal, 3)), PS.Grade)
					SumContr.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63120), CStr(Math.Round(Pore_V, 3)), PS.Grade)
					SumContr.Add_SimpleEqual(TextDecoder.Decode("", 59826), TextDecoder.Decode("", 60885), CStr(Math.Round(B_index, 3)), PS.Grade & TextDecoder.Decode("", 63207))
				End If
				' When the stage uses lining, cb is replaced by the resource-8 value before it
				' enters the ratio and the report.
				If SFP.Walls(0).Stages(Vertic_i).WaterData.UseLining Then
					cb = BinaryResources.GetDouble(8)
				End If
				If summation Then
					SumContr.Add_SimpleEqual(TextDecoder.Decode("", 61887), TextDecoder.Decode("", 63287), CStr(Math.Round(cb, 3)), PS.Grade)
				End If
				' If the combined SVE equals the resource-8 value, the result is set to that value
				' and the ratio is not evaluated.
				If Pore_V = BinaryResources.GetDouble(8) Then
					FSbasal_index = BinaryResources.GetDouble(8)
					If summation Then
						SumContr.Add_SimpleEqual(TextDecoder.Decode("", 62765), TextDecoder.Decode("", 59363), TextDecoder.Decode("", 60745), TextDecoder.Decode("", 59689))
					End If
				Else
					' The resistance, k times Shallowur plus cb plus cw with k from resource 445,
					' is divided by the combined SVE plus B_index. For example, a k-term of 40
					' with cb 5, cw 15, Pore_V 45 and B_index 5 gives 60 / 50 = 1.2.
					FSbasal_index = (BinaryResources.GetDouble(445) * Shallowur + cb + cw) / (Pore_V + B_index)
					If summation Then
						SumContr.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61927), CStr(Math.Round(cw, 3)), PS.Grade & TextDecoder.Decode("", 61461))
						SumContr.Add_FractionGeneric(TextDecoder.Decode("", 60203), TextDecoder.Decode("", 59363), New String(2) {}, {TextDecoder.Decode("", 60277), TextDecoder.Decode("", 63629), TextDecoder.Decode("", 60923) & GeometryHelpers.ConfigTextFour}, {TextDecoder.Decode("", 59669), TextDecoder.Decode("", 63287), TextDecoder.Decode("", 61927)}, New String(2) {}, New String(1) {}, {GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59293)}, {TextDecoder.Decode("", 63120), TextDecoder.Decode("", 60885)}, New String(1) {}, CStr(Math.Round(FSbasal_index, 3)), TextDecoder.Decode("", 59928))
					End If
				End If
			End If
		Else
			' When the level difference is at or below the threshold, there is no heave case, and
			' the resource-86 value is returned without sampling.
			FSbasal_index = BinaryResources.GetDouble(86)
			If summation Then
				SumContr.Add_SimpleEqual(TextDecoder.Decode("", 60203), TextDecoder.Decode("", 59363), TextDecoder.Decode("", 61419), TextDecoder.Decode("", 62553))
			End If
		End If
myexit:
		' Every exit path, including the early jumps to myexit, appends the soil name and the
		' rounded result, wrapped in decoded text, to the by-reference SoilNumber string.
		SoilNumber = SoilNumber & SoilName & TextDecoder.Decode("", 58907) & CStr(Math.Round(FSbasal_index, 3)) & TextDecoder.Decode("", 61346)
		Return FSbasal_index
	End Function

End Module
