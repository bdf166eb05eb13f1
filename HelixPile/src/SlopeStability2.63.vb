' Draws a slice's distributed loads as GDI+ arrow diagrams and manages the per-side soil arrays
' used for side resistance. Both drawing routines map slice coordinates to pixels from graph.Xmin,
' graph.Ymax and the X/Y scales, then fan evenly spaced arrows between a scaled top line and a
' reference line. SetSideSoilProperties samples soil down one side of the slice into caller-owned
' arrays. RedimSideParameters allocates one side's arrays, PassSideParameters copies a slice's
' side arrays onto a neighbour, SideSliceSetTribDX derives tributary widths from the side
' positions, and IntegrateSideResistance_OLD sums friction and cohesion contributions over both
' sides.
Partial Module SlopeStability2
	Partial Public Class Slice
		'----------------------------------------------------------------------------------------

		Public Gap As Double


		''' <summary>
		''' Draws up to three stress diagrams along the slice base, each gated by its own flag:
		''' anchor forces in black, surcharge in blue (with optional side profiles), and entry
		''' forces in orange-red. Each diagram offsets the two base ends perpendicular to BaseAngle
		''' by a value times scale, draws labelled end arrows and unlabelled intermediate arrows,
		''' then joins the tops. The parameters are ByRef, but none is reassigned here.
		''' </summary>
		Public Sub DrawBaseStresses(ByRef graphics As System.Drawing.Graphics,
								   ByRef originX As Integer, ByRef originY As Integer, ByRef graph As GraphDrawing2.GraphSettings, ByRef showAnchorForces As Boolean,
								   ByRef showEntryForces As Boolean, ByRef showSurcharge As Boolean, ByRef scale As Double, ByRef showValues As Boolean,
								   ByRef arrowSpacing As Integer, ByRef font As Drawing.Font, ByRef brush As Drawing.Brush, ByRef showLeftSide As Boolean, ByRef showRightSide As Boolean)
			' One pen serves every diagram, and its colour is changed in place before each later
			' top line, so the anchor outline is black only because that diagram is drawn first.
			Dim pen As New System.Drawing.Pen(System.Drawing.Color.Black, BinaryResources.GetFloat(0)), angle As Double = Me.BaseAngle,
				topX1 As Integer, topY1 As Integer, topX2 As Integer, topY2 As Integer,
				baseX1 As Integer, baseY1 As Integer, baseX2 As Integer, baseY2 As Integer,
				leftLength As Integer, rightLength As Integer, index As Integer, count As Integer, sideCount As Integer,
				stepX As Integer, stepY As Integer, baseDx As Integer, baseDy As Integer,
				arrowX1 As Integer, arrowY1 As Integer, arrowX2 As Integer, arrowY2 As Integer

			' Screen X grows with world X from graph.Xmin, and screen Y is flipped so elevations
			' near graph.Ymax land near originY. The left end uses BottomLeftY and the right end
			' uses BottomLevel, so the base line may slope.
			baseX1 = originX + (Me.LeftX - graph.Xmin) * graph.XScale
			baseY1 = originY + (graph.Ymax - Me.BottomLeftY) * graph.YScale
			baseX2 = originX + (Me.RightX - graph.Xmin) * graph.XScale
			baseY2 = originY + (graph.Ymax - Me.BottomLevel) * graph.YScale

			' The arrow count is the base's pixel length, combined through BinaryResources
			' exponents, divided by arrowSpacing and floored by Int. A short base therefore gives
			' a small count, and that count gates the intermediate arrows below.
			count = Int(CInt(Math.Sqrt(Math.Pow(baseX2 - baseX1, BinaryResources.GetDouble(11)) + Math.Pow(baseY2 - baseY1, BinaryResources.GetDouble(11)))) / arrowSpacing)
			baseDx = baseX2 - baseX1
			baseDy = baseY2 - baseY1
			If showAnchorForces Then
				leftLength = Me.LeftAnchorForce * scale
				rightLength = Me.[Exit] * scale
				' Top points sit off the base along the (-Sin, Cos) direction of BaseAngle, at a
				' distance of value times scale. For example, with an angle of 0 and leftLength
				' 20, topX1 = baseX1 and topY1 = baseY1 + 20. A negative value puts the top on the
				' other side of the base.
				topX1 = baseX1 - leftLength * Math.Sin(angle)
				topY1 = baseY1 + leftLength * Math.Cos(angle)
				topX2 = baseX2 - rightLength * Math.Sin(angle)
				topY2 = baseY2 + rightLength * Math.Cos(angle)

				If count > BinaryResources.GetInt(0) Then
					stepX = topX2 - topX1
					stepY = topY2 - topY1
					For index = BinaryResources.GetInt(0) To count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
						' Each intermediate arrow takes the same fraction index/count along the
						' top line and along the base. Its tail therefore follows the sloped top
						' while its head lands on the base. The Integer product is divided as a
						' Double and rounded back to pixels on assignment.
						arrowX1 = topX1 + stepX * index / count
						arrowY1 = topY1 + stepY * index / count
						arrowX2 = baseX1 + baseDx * index / count
						arrowY2 = baseY1 + baseDy * index / count

						' The label text and the visibility flag of the intermediate arrows both
						' come from BinaryResources, independent of showValues.
						GraphDrawing2.Draw_Arrow_FromTo(graphics, arrowX1, arrowY1, arrowX2, arrowY2, CStr(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, Drawing.Color.Black, font, brush)
					Next
				End If

				' End arrows are labelled with the force rounded to a BinaryResources digit count,
				' and the label is shown only when showValues is set.
				GraphDrawing2.Draw_Arrow_FromTo(graphics, topX1, topY1, baseX1, baseY1, CStr(Math.Round(Me.LeftAnchorForce, BinaryResources.GetInt(2))), showValues, System.Drawing.Color.Black, font, brush)
				GraphDrawing2.Draw_Arrow_FromTo(graphics, topX2, topY2, baseX2, baseY2, CStr(Math.Round(Me.[Exit], BinaryResources.GetInt(2))), showValues, System.Drawing.Color.Black, font, brush)

				graphics.DrawLine(pen, topX1, topY1, topX2, topY2)
			End If

			If showSurcharge Then
				leftLength = Me.Surcharge * scale
				rightLength = Me.Elevation * scale
				topX1 = baseX1 - leftLength * Math.Sin(angle)
				topY1 = baseY1 + leftLength * Math.Cos(angle)
				topX2 = baseX2 - rightLength * Math.Sin(angle)
				topY2 = baseY2 + rightLength * Math.Cos(angle)

				If count > BinaryResources.GetInt(0) Then
					stepX = topX2 - topX1
					stepY = topY2 - topY1
					For index = BinaryResources.GetInt(0) To count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
						arrowX1 = topX1 + stepX * index / count
						arrowY1 = topY1 + stepY * index / count
						arrowX2 = baseX1 + baseDx * index / count
						arrowY2 = baseY1 + baseDy * index / count


						GraphDrawing2.Draw_Arrow_FromTo(graphics, arrowX1, arrowY1, arrowX2, arrowY2, CStr(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, System.Drawing.Color.Blue, font, brush)
					Next
				End If

				GraphDrawing2.Draw_Arrow_FromTo(graphics, topX1, topY1, baseX1, baseY1, CStr(Math.Round(Me.Surcharge, BinaryResources.GetInt(2))), showValues, System.Drawing.Color.Blue, font, brush)
				GraphDrawing2.Draw_Arrow_FromTo(graphics, topX2, topY2, baseX2, baseY2, CStr(Math.Round(Me.Elevation, BinaryResources.GetInt(2))), showValues, System.Drawing.Color.Blue, font, brush)

				' The shared pen turns blue here and stays blue for the side profiles drawn
				' afterwards.
				pen.Color = Drawing.Color.Blue
				graphics.DrawLine(pen, topX1, topY1, topX2, topY2)

				' The left side profile is drawn only when ForwardIncrement exceeds a
				' BinaryResources threshold. When MomentCoefficientLeft does not exceed that
				' threshold, the top points are rebuilt as a vertical profile on the left edge,
				' running from Eta down to the base and widening to Surcharge times scale at the
				' base. Otherwise the top points left over from the surcharge diagram are reused.
				If showLeftSide Then
					If Me.ForwardIncrement > BinaryResources.GetDouble(8) Then
						If Me.MomentCoefficientLeft <= BinaryResources.GetDouble(8) Then
							leftLength = BinaryResources.GetInt(1)
							rightLength = Me.Surcharge * scale
							topX1 = baseX1 - leftLength
							topY1 = baseY1 - (Me.Eta - Me.BottomLeftY) * graph.YScale
							topX2 = baseX1 - rightLength
							topY2 = baseY1
						End If


						' The number of side arrows is the profile's pixel height over
						' arrowSpacing. Because screen Y grows downward, topY2 - topY1 is positive
						' when Eta lies above BottomLeftY.
						sideCount = Int((topY2 - topY1) / arrowSpacing)
						If sideCount > BinaryResources.GetInt(0) Then
							stepX = topX2 - topX1
							stepY = topY2 - topY1
							' This loop runs to sideCount itself rather than one step short, so
							' the last arrow sits at the base end of the profile.
							For index = BinaryResources.GetInt(0) To sideCount Step BinaryResources.GetInt(0)
								arrowX1 = topX1 + stepX * index / sideCount
								arrowY1 = topY1 + stepY * index / sideCount
								' Side arrows are horizontal, and each ends on the left slice edge
								' at its tail's height.
								arrowX2 = baseX1
								arrowY2 = arrowY1
								GraphDrawing2.Draw_Arrow_FromTo(graphics, arrowX1, arrowY1, arrowX2, arrowY2, CStr(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, System.Drawing.Color.Blue, font, brush)
							Next
						End If
						graphics.DrawLine(pen, topX1, topY1, topX2, topY2)
					End If
				End If

				' The right profile mirrors the left one on the right edge. It is gated by Kappa
				' and Abscissa, spans RightSurfaceY down to BottomLevel, widens to Elevation times
				' scale, and sits to the right of baseX2.
				If showRightSide Then
					If Me.Kappa > BinaryResources.GetDouble(8) Then
						If Me.Abscissa <= BinaryResources.GetDouble(8) Then
							leftLength = BinaryResources.GetInt(1)
							rightLength = Me.Elevation * scale
							topX1 = baseX2 + leftLength
							topY1 = baseY2 - (Me.RightSurfaceY - Me.BottomLevel) * graph.YScale
							topX2 = baseX2 + rightLength
							topY2 = baseY2
						End If
						sideCount = Int((topY2 - topY1) / arrowSpacing)
						If sideCount > BinaryResources.GetInt(0) Then
							stepX = topX2 - topX1
							stepY = topY2 - topY1
							For index = BinaryResources.GetInt(0) To sideCount Step BinaryResources.GetInt(0)
								' Tails here are measured from the edge baseX2 by the interpolated
								' width, rather than from topX1.
								arrowX1 = baseX2 + stepX * index / sideCount
								arrowY1 = topY1 + stepY * index / sideCount
								arrowX2 = baseX2
								arrowY2 = arrowY1
								GraphDrawing2.Draw_Arrow_FromTo(graphics, arrowX1, arrowY1, arrowX2, arrowY2, CStr(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, System.Drawing.Color.Blue, font, brush)
							Next
						End If
						graphics.DrawLine(pen, topX1, topY1, topX2, topY2)
					End If
				End If
			End If


			' Entry forces use the same perpendicular construction as the anchor diagram, with
			' Entry at the left end and Reaction at the right.
			If showEntryForces Then
				leftLength = Me.Entry * scale
				rightLength = Me.Reaction * scale
				topX1 = baseX1 - leftLength * Math.Sin(angle)
				topY1 = baseY1 + leftLength * Math.Cos(angle)
				topX2 = baseX2 - rightLength * Math.Sin(angle)
				topY2 = baseY2 + rightLength * Math.Cos(angle)

				If count > BinaryResources.GetInt(0) Then
					stepX = topX2 - topX1
					stepY = topY2 - topY1
					For index = BinaryResources.GetInt(0) To count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
						arrowX1 = topX1 + stepX * index / count
						arrowY1 = topY1 + stepY * index / count
						arrowX2 = baseX1 + baseDx * index / count
						arrowY2 = baseY1 + baseDy * index / count


						GraphDrawing2.Draw_Arrow_FromTo(graphics, arrowX1, arrowY1, arrowX2, arrowY2, CStr(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, System.Drawing.Color.OrangeRed, font, brush)
					Next
				End If


				GraphDrawing2.Draw_Arrow_FromTo(graphics, topX1, topY1, baseX1, baseY1, CStr(Math.Round(Me.Entry, BinaryResources.GetInt(2))), showValues, System.Drawing.Color.OrangeRed, font, brush)
				GraphDrawing2.Draw_Arrow_FromTo(graphics, topX2, topY2, baseX2, baseY2, CStr(Math.Round(Me.Reaction, BinaryResources.GetInt(2))), showValues, System.Drawing.Color.OrangeRed, font, brush)

				pen.Color = Drawing.Color.OrangeRed
				graphics.DrawLine(pen, topX1, topY1, topX2, topY2)
			End If
			' The pen is created in this method, so it is disposed here. The graphics, font and
			' brush belong to the caller.
			pen.Dispose()

		End Sub


		''' <summary>
		''' Draws one blue pressure diagram on the slice's top surface, from LeftHead to RightHead.
		''' Here the tops are offset along (+Sin, -Cos) of ForceInclination, which places them above
		''' the surface so the arrows point down onto it. Arrow spacing is a fixed BinaryResources
		''' value rather than a parameter.
		''' </summary>
		Public Sub Draw_WavePressuresOnTop(ByRef graphics As System.Drawing.Graphics,
								   ByRef originX As Integer, ByRef originY As Integer, ByRef graph As GraphDrawing2.GraphSettings, ByRef scale As Double,
								   ByRef showValues As Boolean,
								   ByRef font As Drawing.Font, ByRef brush As Drawing.Brush)


			' Pressures times scale are rounded to whole pixels when assigned to Integer.
			Dim leftLength As Integer = Me.PressureUp * scale, rightLength As Integer = Me.PressureDown * scale
			Dim pen As New System.Drawing.Pen(System.Drawing.Color.Black, BinaryResources.GetFloat(0)), spacing As Integer = BinaryResources.GetInt(71), index As Integer,
				angle As Double, baseX1 As Integer, baseY1 As Integer, baseX2 As Integer, baseY2 As Integer,
				topX1 As Integer, topY1 As Integer, topX2 As Integer, topY2 As Integer,
				count As Integer, stepX As Integer, stepY As Integer, baseDx As Integer, baseDy As Integer,
				arrowX1 As Integer, arrowY1 As Integer, arrowX2 As Integer, arrowY2 As Integer

			angle = Me.ForceInclination
			baseX1 = originX + (Me.LeftX - graph.Xmin) * graph.XScale
			baseY1 = originY + (graph.Ymax - Me.LeftHead) * graph.YScale
			baseX2 = originX + (Me.RightX - graph.Xmin) * graph.XScale
			baseY2 = originY + (graph.Ymax - Me.RightHead) * graph.YScale

			' For example, with a ForceInclination of 0 and leftLength 30, topX1 = baseX1 and
			' topY1 = baseY1 - 30, so the tail sits 30 pixels above the left top point.
			topX1 = baseX1 + leftLength * Math.Sin(angle)
			topY1 = baseY1 - leftLength * Math.Cos(angle)
			topX2 = baseX2 + rightLength * Math.Sin(angle)
			topY2 = baseY2 - rightLength * Math.Cos(angle)

			' The count uses the same length rule as DrawBaseStresses, but divides by the fixed
			' spacing.
			count = Int(CInt(Math.Sqrt(Math.Pow(baseX2 - baseX1, BinaryResources.GetDouble(11)) + Math.Pow(baseY2 - baseY1, BinaryResources.GetDouble(11)))) / spacing)
			baseDx = baseX2 - baseX1
			baseDy = baseY2 - baseY1


			If count > BinaryResources.GetInt(0) Then
				stepX = topX2 - topX1
				stepY = topY2 - topY1
				For index = BinaryResources.GetInt(0) To count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
					arrowX1 = topX1 + (stepX * index) / count
					arrowY1 = topY1 + (stepY * index) / count
					arrowX2 = baseX1 + (baseDx * index) / count
					arrowY2 = baseY1 + (baseDy * index) / count
					GraphDrawing2.Draw_Arrow_FromTo(graphics, arrowX1, arrowY1, arrowX2, arrowY2, CStr(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, Drawing.Color.Blue, font, brush)
				Next
			End If
			GraphDrawing2.Draw_Arrow_FromTo(graphics, topX1, topY1, baseX1, baseY1, CStr(Math.Round(Me.PressureUp, BinaryResources.GetInt(2))), showValues, System.Drawing.Color.Blue, font, brush)
			GraphDrawing2.Draw_Arrow_FromTo(graphics, topX2, topY2, baseX2, baseY2, CStr(Math.Round(Me.PressureDown, BinaryResources.GetInt(2))), showValues, System.Drawing.Color.Blue, font, brush)

			pen.Color = Drawing.Color.Blue
			graphics.DrawLine(pen, topX1, topY1, topX2, topY2)
			pen.Dispose()
		End Sub

		''' <summary>
		''' Replaces one side's six arrays with new zero-filled arrays sized from upperIndex,
		''' discarding their earlier contents. isLeft chooses which set is replaced, and the other
		''' side's arrays are left untouched.
		''' </summary>
		Public Sub RedimSideParameters(ByRef isLeft As Boolean,
								 ByRef upperIndex As Integer)

			If isLeft Then
				Me.LeftCohesionArray = New Double(upperIndex + BinaryResources.GetInt(0) - 1) {}
				Me.LeftFriction = New Double(upperIndex + BinaryResources.GetInt(0) - 1) {}
				Me.Forces = New Double(upperIndex + BinaryResources.GetInt(0) - 1) {}
				Me.CohesionValues = New Double(upperIndex + BinaryResources.GetInt(0) - 1) {}
				Me.LeftSliceX = New Double(upperIndex + BinaryResources.GetInt(0) - 1) {}
				Me.LeftTribDX = New Double(upperIndex + BinaryResources.GetInt(0) - 1) {}
			Else
				Me.Pressures = New Double(upperIndex + BinaryResources.GetInt(0) - 1) {}
				Me.RightFriction = New Double(upperIndex + BinaryResources.GetInt(0) - 1) {}
				Me.RightSoilCohesion = New Double(upperIndex + BinaryResources.GetInt(0) - 1) {}
				Me.CohesionValuesRight = New Double(upperIndex + BinaryResources.GetInt(0) - 1) {}
				Me.RightSliceX = New Double(upperIndex + BinaryResources.GetInt(0) - 1) {}
				Me.RightTribDX = New Double(upperIndex + BinaryResources.GetInt(0) - 1) {}
			End If
		End Sub

		''' <summary>
		''' Samples soil down one vertical side of the slice and fills five caller arrays with
		''' friction, cohesion, elevation, vertical stress and a friction-derived factor per point.
		''' isLeft picks the side's top (LeftHead or RightHead), bottom (BottomLeftY or
		''' BottomLevel), ground surface (Eta or RightSurfaceY) and x.
		''' </summary>
		Public Sub SetSideSoilProperties(ByRef isLeft As Boolean,
										ByRef sliceSpacing As Double, ByRef frictions() As Double, ByRef cohesions() As Double, ByRef elevations() As Double, ByRef stresses() As Double, ByRef factors() As Double,
										ByRef section As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, ByRef boring As BoringHelpers.Boring,
										ByRef codes As SoilCodeDefaults.SoilCodeSet, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel)

			Dim index As Integer, count As Integer, height As Double, x As Double, verticalStress As Double, top As Double, bottom As Double, surface As Double, soil As EarthPressure.SoilLayer2


			If isLeft Then
				top = Me.LeftHead
				bottom = Me.BottomLeftY
				surface = Me.Eta
				x = Me.LeftX
			Else
				top = Me.RightHead
				bottom = Me.BottomLevel
				surface = Me.RightSurfaceY
				x = Me.RightX
			End If

			' The interval count is the side height over sliceSpacing, rounded on assignment to
			' Integer. When the top is above the bottom, the count is raised to at least a
			' BinaryResources minimum. For example, top 10, bottom 4 and spacing 0.5 give a count
			' of 12.
			count = (top - bottom) / sliceSpacing
			If top > bottom Then
				count = Math.Max(count, BinaryResources.GetInt(0))
			End If

			height = top - bottom

			' ReDim without Preserve replaces all five caller arrays, so anything passed in is
			' lost. The top elevation goes at a BinaryResources index and the bottom elevation at
			' index count.
			ReDim frictions(count + BinaryResources.GetInt(0) - 1), cohesions(count + BinaryResources.GetInt(0) - 1), elevations(count + BinaryResources.GetInt(0) - 1), stresses(count + BinaryResources.GetInt(0) - 1), factors(count + BinaryResources.GetInt(0) - 1)
			elevations(BinaryResources.GetInt(1)) = top
			elevations(count) = bottom

			' Intermediate elevations step linearly down from the top: elevation = top -
			' height*index/count. For example, top 10, height 6, count 12 and index 3 give 8.5.
			If bottom < top And count > BinaryResources.GetInt(1) Then
				For index = BinaryResources.GetInt(0) To count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
					elevations(index) = elevations(BinaryResources.GetInt(1)) - (height) * index / count
				Next
			End If

			For index = BinaryResources.GetInt(1) To count Step BinaryResources.GetInt(0)

				' Soil is looked up at the side's x and each sampled elevation, and the friction,
				' cohesion and stress for that point all come from this one layer.
				soil = UnitConversions.SoilAt_XYZ_DS(sectionIndex,
									x, elevations(index), section, boring, soils, codes, BinaryResources.GetInt(0) <> 0, section.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project.Slabs, project, BinaryResources.GetDouble(8))

				frictions(index) = soil.FrictionAngle

				' Math.Sin works in radians, so FrictionAngle is used here as a radian value.
				factors(index) = BinaryResources.GetDouble(9) - Math.Sin(frictions(index))

				cohesions(index) = soil.Cohesion * section.ProjectInfo.w

				' The stress input is the depth below the side's surface, clamped from below by a
				' BinaryResources value and multiplied by one wall's GroundWater.Height and
				' ProjectInfo.v. SurfaceCalculations.SVE then produces the stored stress.
				verticalStress = (Math.Max(BinaryResources.GetDouble(8), surface - elevations(index))) * section.Walls(BinaryResources.GetInt(1)).GroundWater.Height * section.ProjectInfo.v
				stresses(index) = SurfaceCalculations.SVE(project.Slabs, sectionIndex, x, elevations(index), surface, verticalStress, boring, BinaryResources.GetInt(1) <> 0, section.ProjectInfo.UnitSystem, soils,
								   section, BinaryResources.GetInt(1) <> 0, section.UseCustomLineMode, codes, BinaryResources.GetInt(1) <> 0, project)

				' For one soil type whose rock strength model is at or above a threshold, a rock
				' shear model replaces cohesion and friction. It is fed the normal stress
				' stress*factor, and its result divided by the case's F_Su becomes the cohesion.
				' This step relies on stresses and factors having been set for this index above.
				If soil.SoilType = BinaryResources.GetInt(16) Then
					If soil.RockStrengthModel >= BinaryResources.GetInt(0) Then
						Dim normalStress As Double = stresses(index) * factors(index)
						cohesions(index) = RockShearModels.ShearStrength.ReturnShearStrength(soil, normalStress) / codes.Cases(BinaryResources.GetInt(1)).F_Su
						frictions(index) = BinaryResources.GetDouble(8)
					End If
				End If

			Next


		End Sub

		''' <summary>
		''' Rebuilds LeftTribDX and RightTribDX so each side position gets its width from
		''' SideSliceTribDX. A side whose position array is Nothing keeps its existing width array.
		''' Any exception ends the method without a rethrow, and entries filled up to that point
		''' remain.
		''' </summary>
		Public Sub SideSliceSetTribDX()
			Try

				Dim upper As Integer, index As Integer
				If Not (Me.LeftSliceX Is Nothing) Then
					ReDim Me.LeftTribDX(Me.LeftSliceX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1)
					upper = Me.LeftSliceX.GetUpperBound(BinaryResources.GetInt(1))
					For index = BinaryResources.GetInt(1) To upper Step BinaryResources.GetInt(0)
						Me.LeftTribDX(index) = Me.SideSliceTribDX(Me.LeftSliceX(index), BinaryResources.GetInt(0) <> 0)
					Next
				End If
				If Not (Me.RightSliceX Is Nothing) Then
					upper = Me.RightSliceX.GetUpperBound(BinaryResources.GetInt(1))
					ReDim Me.RightTribDX(upper + BinaryResources.GetInt(0) - 1)
					For index = BinaryResources.GetInt(1) To upper Step BinaryResources.GetInt(0)
						Me.RightTribDX(index) = Me.SideSliceTribDX(Me.RightSliceX(index), BinaryResources.GetInt(1) <> 0)
					Next
				End If

			Catch ex As Exception
				ex.ToString()
			End Try
		End Sub
		''' <summary>
		''' Returns the tributary width of a side point at elevation position. The default is DeltaX
		''' times a BinaryResources factor. Points below the higher of the two bottoms, or above the
		''' lower of the two heads, are tapered linearly towards their own side's bottom or head.
		''' </summary>
		Private Function SideSliceTribDX(ByRef position As Double, ByRef isLeft As Boolean) As Double

			Dim width As Double, lowerTop As Double, upperBottom As Double


			width = DeltaX * BinaryResources.GetDouble(17)
			lowerTop = Math.Min(Me.LeftHead, Me.RightHead)
			upperBottom = Math.Max(Me.BottomLeftY, Me.BottomLevel)
			' The position is rounded to a BinaryResources digit count before this comparison
			' against lowerTop and upperBottom, and the taper branches are entered only when the
			' test passes. Otherwise the default width is returned.
			If Not (If(Not (Math.Round(position, BinaryResources.GetInt(17)) <= lowerTop), 1, 0) = BinaryResources.GetInt(1) And If(Not (Math.Round(position, BinaryResources.GetInt(17)) >= upperBottom), 1, 0) = BinaryResources.GetInt(1)) Then

				If isLeft Then
					If position < upperBottom Then
						width = BinaryResources.GetDouble(8)
						If position > Me.BottomLeftY Then
							' For example, with BottomLeftY 2, upperBottom 4, position 3 and
							' DeltaX 1.5, the width is 1.5*1/2 = 0.75.
							width = DeltaX * (position - Me.BottomLeftY) / (upperBottom - Me.BottomLeftY)
						End If
					ElseIf position > lowerTop Then
						width = BinaryResources.GetDouble(8)
						If position < Me.LeftHead Then
							' For example, with LeftHead 10, upperBottom 4, position 8 and DeltaX
							' 1.5, the width is 1.5*2/6 = 0.5.
							width = DeltaX * (Me.LeftHead - position) / (Me.LeftHead - upperBottom)
						End If
					End If
				Else
					' The right side tapers the same way, but against BottomLevel and RightHead.
					If position < upperBottom Then
						width = BinaryResources.GetDouble(8)
						If position > Me.BottomLevel Then
							width = DeltaX * (position - Me.BottomLevel) / (upperBottom - Me.BottomLevel)
						End If
					ElseIf position > lowerTop Then
						width = BinaryResources.GetDouble(8)
						If position < Me.RightHead Then
							width = DeltaX * (Me.RightHead - position) / (Me.RightHead - upperBottom)
						End If
					End If
				End If
			End If
			Return width
		End Function
		''' <summary>
		''' Copies one slice's side data onto a neighbour. With toLeft set, the source's right-side
		''' arrays feed the target's left side; otherwise the source's left side feeds the target's
		''' right side. The target's arrays are reallocated through RedimSideParameters first.
		''' Tributary widths are not copied, and SideSliceSetTribDX rebuilds them. The source's
		''' position array must not be Nothing, because its bound is read directly.
		''' </summary>
		Public Sub PassSideParameters(ByRef source As Slice,
									   ByRef target As Slice,
									   ByVal toLeft As Boolean)
			Dim upper As Integer, index As Integer

			If toLeft Then
				upper = source.RightSliceX.GetUpperBound(BinaryResources.GetInt(1))
				target.RedimSideParameters(BinaryResources.GetInt(0) <> 0, upper)
				For index = BinaryResources.GetInt(1) To upper Step BinaryResources.GetInt(0)
					' The copy is positional: Pressures pairs with LeftCohesionArray,
					' RightSoilCohesion with Forces, and CohesionValuesRight with CohesionValues,
					' alongside the friction and position arrays.
					target.LeftCohesionArray(index) = source.Pressures(index)
					target.LeftFriction(index) = source.RightFriction(index)
					target.Forces(index) = source.RightSoilCohesion(index)
					target.CohesionValues(index) = source.CohesionValuesRight(index)
					target.LeftSliceX(index) = source.RightSliceX(index)
				Next
			Else
				upper = source.LeftSliceX.GetUpperBound(BinaryResources.GetInt(1))
				target.RedimSideParameters(BinaryResources.GetInt(1) <> 0, upper)
				For index = BinaryResources.GetInt(1) To upper Step BinaryResources.GetInt(0)
					target.Pressures(index) = source.LeftCohesionArray(index)
					target.RightFriction(index) = source.LeftFriction(index)
					target.RightSoilCohesion(index) = source.Forces(index)
					target.CohesionValuesRight(index) = source.CohesionValues(index)
					target.RightSliceX(index) = source.LeftSliceX(index)
				Next
			End If
		End Sub
		''' <summary>
		''' Sums side resistance over both sides as a trapezoid-style sum: each interval's position
		''' difference times the sum of its two end values. frictionPart and cohesionPart are ByRef
		''' outputs, reset at the start, and the method returns their sum. LeftSliceX and
		''' RightSliceX must both be non-Nothing, because both bounds are read unconditionally.
		''' </summary>
		Public Function IntegrateSideResistance_OLD(ByRef mode As Double, ByRef cap As Double, ByRef factor As Double, ByRef frictionPart As Double,
													ByRef cohesionPart As Double) As Double
			Dim nextIndex As Integer, index As Integer, upper As Integer, Tan_Kohesion_A As Double, Kohesion_B As Double

			frictionPart = BinaryResources.GetDouble(8)
			cohesionPart = BinaryResources.GetDouble(8)

			upper = Me.LeftSliceX.GetUpperBound(BinaryResources.GetInt(1))
			If upper > BinaryResources.GetInt(1) Then
				For index = BinaryResources.GetInt(1) To upper - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
					nextIndex = index + BinaryResources.GetInt(0)
					Tan_Kohesion_A = Me.CohesionValues(index)
					Kohesion_B = Me.CohesionValues(nextIndex)
					' The cohesion values are capped at cap only when mode equals a
					' BinaryResources value.
					If mode = BinaryResources.GetDouble(3) Then
						Tan_Kohesion_A = Math.Min(Tan_Kohesion_A, cap)
						Kohesion_B = Math.Min(Kohesion_B, cap)
					End If

					' The friction term multiplies Forces by the possibly capped CohesionValues
					' and by the tangent of the friction angle. The interval width
					' LeftSliceX(index) - LeftSliceX(nextIndex) is positive only when positions
					' decrease with index.
					frictionPart = frictionPart + (Me.LeftSliceX(index) - Me.LeftSliceX(nextIndex)) * (Me.Forces(index) * Tan_Kohesion_A * Math.Tan(Me.LeftFriction(index)) + Me.Forces(nextIndex) * Kohesion_B * Math.Tan(Me.LeftFriction(nextIndex)))
					cohesionPart = cohesionPart + (Me.LeftSliceX(index) - Me.LeftSliceX(nextIndex)) * (Me.LeftCohesionArray(index) + Me.LeftCohesionArray(nextIndex))
				Next
			End If
			upper = Me.RightSliceX.GetUpperBound(BinaryResources.GetInt(1))
			If upper > BinaryResources.GetInt(1) Then
				For index = BinaryResources.GetInt(1) To upper - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
					nextIndex = index + BinaryResources.GetInt(0)
					Tan_Kohesion_A = Me.CohesionValuesRight(index)
					Kohesion_B = Me.CohesionValuesRight(nextIndex)
					If mode = BinaryResources.GetDouble(3) Then
						Tan_Kohesion_A = Math.Min(Tan_Kohesion_A, cap)
						Kohesion_B = Math.Min(Kohesion_B, cap)
					End If

					' The right side repeats the left-side sums with its own arrays:
					' RightSoilCohesion, CohesionValuesRight, RightFriction and Pressures.
					frictionPart = frictionPart + (Me.RightSliceX(index) - Me.RightSliceX(nextIndex)) * (Me.RightSoilCohesion(index) * Tan_Kohesion_A * Math.Tan(Me.RightFriction(index)) + Me.RightSoilCohesion(nextIndex) * Kohesion_B * Math.Tan(Me.RightFriction(nextIndex)))
					cohesionPart = cohesionPart + (Me.RightSliceX(index) - Me.RightSliceX(nextIndex)) * (Me.Pressures(index) + Me.Pressures(nextIndex))
				Next
			End If

			' In the final scaling, each part is multiplied by DeltaX over its own BinaryResources
			' constant, and factor scales only the cohesion part.
			frictionPart = frictionPart * (DeltaX / BinaryResources.GetDouble(11))
			cohesionPart = cohesionPart * (DeltaX / BinaryResources.GetDouble(15) * factor)

			Return frictionPart + cohesionPart
		End Function
		'--------------------------------------------------------------------------------
	End Class
End Module
