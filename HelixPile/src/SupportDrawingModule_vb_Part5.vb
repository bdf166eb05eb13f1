' Holds module-wide Boolean display and analysis switches, plus a renderer that draws wave lines
' over water, sheet-pile sections in elevation and in plan, and support elements. Waves flow
' through three layers: DrawWaves picks the left and right water spans and a starting phase,
' DrawWaveBetweenCoordinates checks the wave settings and picks the wavelength and first-crest
' height, and DrawWaveBetweenCoordinatesBASIC traces the dashed sine polyline in pixels. Both
' sheeting routines build a closed polygon, fill it with the wall brush and outline it with the
' pen. DrawSupports sends each support to a type-specific routine, then draws shared-load links in
' a separate second pass.
Partial Friend Module SupportDrawingModule

	''' <summary>
	''' Shared module fields, so a value set anywhere stays in force for every later drawing call.
	''' </summary>
	Public NoNegativeWaves As Boolean = False
	Public ShowWaveLabels As Boolean = False
	Public ShowDimensions As Boolean = True
	Public UseLegacyScale As Boolean = True
	Public ShowSupportLoads As Boolean = True
	Public ShowStressRatios As Boolean = True
	Public ShowFootingLabels As Boolean = False
	Public UseDeepAnalysis As Boolean = False
	Public ShowHatching As Boolean = False
	Public ShowBoltHoles As Boolean = True
	Public UseFixedTiebacks As Boolean = True


	Partial Public Class BoringSectionRenderer


		''' <summary>
		''' Draws waves on up to two spans: left from the plot's Xmin (or _shxm) to the wall edge,
		''' and right from the wall edge (or _shxp) to Xmax. Each span is drawn only where the
		''' ground at its wall edge lies below the water level sel.Z.
		''' </summary>
		Public Shared Sub DrawWaves(ByRef g As Graphics, ByVal sel As FlowBoundaryHelpers.AnalysisOptions, ByVal CORE As StageListHelpers.StageSettings, ByVal x As Integer, ByVal z As Integer, ByRef expar As GraphDrawing2.GraphSettings, ByVal DrawingData As ProjectInfoHelper.ProjectInfo2, ByRef _ShowPrintingRange As Boolean, ByRef _shxm As Double, ByRef _shxp As Double, ByRef expf As Font, ByRef core_ As SummaryTableBuilder.DesignSection, ByRef _max_x As Double, ByRef _max_z As Double)

			' A DesignMethod of zero or less means no waves are drawn at all.
			If CORE.WaveSettings.DesignMethod > 0 Then

				Dim x1 As Double = expar.Xmin
				' Both wall edges start at the first anchor's X, so Anchors3 is assumed to hold at
				' least one element.
				Dim x2 As Double = core_.Anchors3(0).X
				Dim x2right As Double = core_.Anchors3(0).X
				Dim x_right As Double = expar.Xmax

				' Only the outer left edge and the right span's start move to the printing range;
				' x2 stays at the anchor.
				If _ShowPrintingRange = True Then
					x1 = _shxm
					x2right = _shxp
				End If

				Dim ismajor As Boolean

				' In deep-foundation mode the wall edges come from the first footing's outline,
				' cut at a height of a stored factor times (_max_x + _max_z). The leftmost and
				' rightmost cuts replace x2 and x2right, even when a printing range is set. With
				' no cuts, the earlier edges stay.
				If core_.DeepFNDanalysisMode > 0 Then
					If core_.Footings.Count > 0 Then
						Dim footing As FootingModule.Footing = core_.Footings.Item(0)
						Dim listintxl As New List(Of Double)
						listintxl = footing.ReturnListOfIntersectsAtY(BinaryResources.GetDouble(17) * (_max_x + _max_z))
						If listintxl.Count > 0 Then
							x2 = GeometryHelpers.List_FindMIN(listintxl)
							x2right = GeometryHelpers.List_FindMAX(listintxl)
						End If
					End If
				End If

				' The left span is checked at its wall edge x2, using the surface with walls
				' ignored.
				Dim y_surface_left As Double = SurfaceCalculations.Y_SurfaceNoWalls(x2, CORE)
				Dim waveAngle As Double = BinaryResources.GetDouble(12)
				Dim speedleft As Boolean = True
				If y_surface_left < sel.Z Then

					' The direction code decides: 0 skips the span, -1 switches the starting phase
					' to a second stored constant, and any other value keeps the default phase.
					Dim start_first As Integer = CORE.WaveSettings.WaterTypeDirectionLeft(CORE)
					If start_first <> 0 Then

						' False makes the BASIC routine walk from x2 back toward x1, so the phase
						' starts at the wall and grows outward.
						ismajor = False
						If start_first = -1 Then
							waveAngle = BinaryResources.GetDouble(84)
						End If

						' waveAngle is passed as the starting phase angle.
						DrawWaveBetweenCoordinates(speedleft, g, expar, x, z, CORE, x1, x2, sel.Z, ismajor, DrawingData, waveAngle)

					End If

				End If

				' The right span is tested on its own, so either side, both or neither may get
				' waves.
				If SurfaceCalculations.Y_SurfaceNoWalls(x2right, CORE) < sel.Z Then

					Dim start_first As Integer = CORE.WaveSettings.WaterTypeDirectionRight(CORE)
					If start_first <> 0 Then

						' True makes the BASIC routine walk from x2right toward x_right, again
						' starting the phase at the wall side.
						ismajor = True
						' waveAngle is reset in both branches because the left side may already have
						' changed it.
						If start_first = -1 Then
							waveAngle = BinaryResources.GetDouble(84)
						Else
							waveAngle = BinaryResources.GetDouble(12)
						End If

						' speedleft is never changed from True, so both spans use the stored
						' wavelength chosen in DrawWaveBetweenCoordinates, not
						' WaveSettings.WaveLength.
						DrawWaveBetweenCoordinates(speedleft, g, expar, x, z, CORE, x2right, x_right, sel.Z, ismajor, DrawingData, waveAngle)

					End If

				End If

			End If

		End Sub


		''' <summary>
		''' Checks the wave settings, picks the wavelength and first-crest height, and hands the
		''' rest to DrawWaveBetweenCoordinatesBASIC.
		''' </summary>
		Public Shared Sub DrawWaveBetweenCoordinates(ByVal speed_ As Boolean, ByRef gx As Graphics, ByRef expar As GraphDrawing2.GraphSettings, ByRef x As Integer, ByRef z As Integer, ByVal CORE As StageListHelpers.StageSettings, ByRef x1 As Double, ByRef x2 As Double, ByRef y0 As Double, ByVal ismajor As Boolean, ByRef DrawingData As ProjectInfoHelper.ProjectInfo2, Optional ByVal waveAngle As Double = Math.PI / 2)

			Dim l As Double = CORE.WaveSettings.WaveLength
			Dim h As Double = CORE.WaveSettings.Hs

			' The guard tests the configured wavelength before speed_ can replace it, so a zero
			' WaveLength stops drawing in both modes.
			If l = 0 OrElse h <= 0 Then Return

			' When speed_ is set, the length becomes a fixed stored constant, with a different
			' constant when UnitSystem is above 1.
			If speed_ = True Then
				l = BinaryResources.GetDouble(85)
				If DrawingData.UnitSystem > 1 Then l = BinaryResources.GetDouble(60)
			End If

			Dim H_inc As Double = 0
			' An incident height is fetched only for a positive starting phase; otherwise H_inc
			' stays 0 and the whole curve uses the Hs-based amplitude.
			If waveAngle > 0 Then H_inc = CORE.WaveSettings.Return_Hinc(Nothing, DrawingData)

			DrawWaveBetweenCoordinatesBASIC(gx, expar, x, z, h, l, x1, x2, y0, ismajor, DrawingData, waveAngle, H_inc)

		End Sub


		''' <summary>
		''' Traces y = y0 + sin(phase) * amplitude in world units and maps each point to pixels as
		''' px = x + (X - Xmin) * XScale and py = z + (Ymax - Y) * YScale, so world Y up becomes
		''' screen Y down.
		''' </summary>
		Public Shared Sub DrawWaveBetweenCoordinatesBASIC(ByRef gx As Graphics, ByRef expar As GraphDrawing2.GraphSettings, ByRef x As Integer, ByRef z As Integer, ByRef h As Double, ByRef l As Double, ByRef x1 As Double, ByRef x2 As Double, ByRef y0 As Double, ByVal ismajor As Boolean, ByRef DrawingData As ProjectInfoHelper.ProjectInfo2, Optional ByVal waveAngle As Double = Math.PI / 2, Optional ByVal H_inc As Double = 0)

			Dim dx0 As Double = BinaryResources.GetDouble(60)
			' The step is capped at a stored constant and at the span divided by a stored count,
			' so short spans still get several segments.
			dx0 = Math.Min(dx0, (x2 - x1) / BinaryResources.GetDouble(85))
			' SW is the normal amplitude: Hs divided by a stored constant.
			Dim SW As Double = h / BinaryResources.GetDouble(11)
			Dim angle0 As Double = waveAngle
			' Assigning to Integer rounds the segment count. dx0 is then recomputed so m equal
			' steps fill the span exactly; for example, a 10-unit span with a 3-unit step gives m
			' = 3 and dx0 = 3.333.
			Dim m As Integer = Math.Abs(x1 - x2) / dx0
			dx0 = Math.Abs(x2 - x1) / m

			Dim hdr As Double = SW
			' A non-zero incident height replaces the amplitude for the first point only; the
			' loops reset it per point.
			If H_inc <> 0 Then hdr = H_inc

			' sy is the pixel Y of the first point, at phase waveAngle; each loop starts its first
			' segment from here.
			Dim sy As Integer = z + (expar.Ymax - (y0 + (Math.Sin(waveAngle) * hdr))) * expar.YScale
			Dim x11, y11, y22 As Integer
			' The pen is blue and dashed despite its name, and it is disposed at the end of the
			' method.
			Dim white_ As Pen = New Pen(Color.Blue)
			white_.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash

			' Either way the phase advances by distance from the starting edge divided by l, so l
			' is the length per radian, not per full wave.
			If ismajor = True Then
				x11 = x + ((x1 - expar.Xmin) * expar.XScale)

				For xx As Double = x1 + dx0 To x2 Step dx0
					angle0 = waveAngle + (xx - x1) / l
					hdr = SW
					' The incident height applies only while the phase has advanced less than a
					' stored constant from the start; further on, SW is used.
					If H_inc <> 0 AndAlso angle0 - waveAngle < BinaryResources.GetDouble(12) Then hdr = H_inc
					y22 = z + (expar.Ymax - (y0 + (Math.Sin(angle0) * hdr))) * expar.YScale
					y11 = x + ((xx - expar.Xmin) * expar.XScale)
					gx.DrawLine(white_, x11, sy, y11, y22)
					' Each segment's end becomes the next segment's start; y11 holds a pixel X
					' despite its name.
					x11 = y11 : sy = y22
				Next xx

			Else
				' The mirrored walk starts at the x2 pixel and steps toward x1, so the phase grows
				' leftward from the wall.
				x11 = x + ((x2 - expar.Xmin) * expar.XScale)

				For xx As Double = x2 - dx0 To x1 Step -dx0
					angle0 = waveAngle + (x2 - xx) / l
					hdr = SW
					If H_inc <> 0 AndAlso angle0 - waveAngle < BinaryResources.GetDouble(12) Then hdr = H_inc
					y22 = z + (expar.Ymax - (y0 + (Math.Sin(angle0) * hdr))) * expar.YScale
					y11 = x + ((xx - expar.Xmin) * expar.XScale)
					gx.DrawLine(white_, x11, sy, y11, y22)
					x11 = y11 : sy = y22
				Next xx

			End If

			white_.Dispose()

		End Sub


		''' <summary>
		''' Builds the elevation outline of a sheet section as a closed polygon, with X widths
		''' scaled by L and Y heights by dz. Type 1 uses a shorter point list and Type 0 a longer
		''' one with intermediate steps. LeftRight True grows the shape leftward from x + xaxonia,
		''' and False grows it rightward from x.
		''' </summary>
		Public Shared Sub DrawCorrugatedSheetingSection(ByRef gx As Graphics, ByRef x As Double, ByRef z As Double, ByRef MySection As SectionLibrary.SheetSection, ByRef L As Double, ByRef dz As Double, ByVal LeftRight As Boolean, ByRef pnblack_ As Pen, ByRef brushwall As System.Drawing.Brush, ByRef zaxonia As Integer, ByRef xaxonia As Integer)
			Dim xx() As PointF = Nothing
			Dim aa As New Drawing2D.GraphicsPath

			Select Case MySection.Type

				Case Is = 1

					If LeftRight = True Then

						' Points are placed through stored integer indices; any slot left
						' unassigned would stay at (0,0) and pull the polygon to the origin.
						ReDim xx(0 To BinaryResources.GetInt(19) - 1)
						xx(0).X = x + xaxonia
						xx(0).Y = z
						' The flange width never falls below zaxonia pixels, so narrow flanges
						' stay visible.
						xx(1).X = xx(0).X - Math.Max(zaxonia, MySection.SideFlangeH * L)
						xx(1).Y = xx(0).Y
						xx(BinaryResources.GetInt(3)).X = xx(1).X
						xx(BinaryResources.GetInt(3)).Y = xx(1).Y + MySection.tSkin * dz
						' The skin thickness never falls below a stored minimum pixel width, so
						' thin walls still render.
						xx(BinaryResources.GetInt(2)).X = xx(0).X - Math.Max(BinaryResources.GetDouble(11), MySection.tSkin * L)
						xx(BinaryResources.GetInt(2)).Y = xx(BinaryResources.GetInt(3)).Y
						xx(BinaryResources.GetInt(15)).X = xx(BinaryResources.GetInt(2)).X
						' The inner face stops tSkin short of the full Width, which gives the far
						' flange the same thickness as the near one.
						xx(BinaryResources.GetInt(15)).Y = xx(0).Y + (MySection.Width - MySection.tSkin) * dz
						xx(BinaryResources.GetInt(16)).X = xx(1).X
						xx(BinaryResources.GetInt(16)).Y = xx(BinaryResources.GetInt(15)).Y
						xx(BinaryResources.GetInt(17)).X = xx(BinaryResources.GetInt(16)).X
						xx(BinaryResources.GetInt(17)).Y = xx(0).Y + (MySection.Width * dz)
						xx(BinaryResources.GetInt(18)).X = xx(0).X
						xx(BinaryResources.GetInt(18)).Y = xx(BinaryResources.GetInt(17)).Y

					Else

						ReDim xx(0 To BinaryResources.GetInt(19) - 1)
						xx(0).X = x
						xx(0).Y = z
						xx(1).X = x + Math.Max(zaxonia, MySection.SideFlangeH * L)
						xx(1).Y = xx(0).Y
						xx(BinaryResources.GetInt(3)).X = xx(1).X
						xx(BinaryResources.GetInt(3)).Y = xx(1).Y + MySection.tSkin * dz
						xx(BinaryResources.GetInt(2)).X = x + Math.Max(BinaryResources.GetDouble(11), MySection.tSkin * L)
						xx(BinaryResources.GetInt(2)).Y = xx(BinaryResources.GetInt(3)).Y
						xx(BinaryResources.GetInt(15)).X = xx(BinaryResources.GetInt(2)).X
						xx(BinaryResources.GetInt(15)).Y = xx(0).Y + (MySection.Width - MySection.tSkin) * dz
						xx(BinaryResources.GetInt(16)).X = xx(1).X
						xx(BinaryResources.GetInt(16)).Y = xx(BinaryResources.GetInt(15)).Y
						xx(BinaryResources.GetInt(17)).X = xx(BinaryResources.GetInt(16)).X
						xx(BinaryResources.GetInt(17)).Y = xx(0).Y + (MySection.Width * dz)
						xx(BinaryResources.GetInt(18)).X = xx(0).X
						xx(BinaryResources.GetInt(18)).Y = xx(BinaryResources.GetInt(17)).Y

					End If

				Case Is = 0
					' lsideflange is Width minus a stored multiple of SideFlangeH, divided by a
					' stored count. Intermediate steps sit at one, then two further stored
					' multiples of it below the inner face.
					Dim lsideflange As Double = MySection.Width - BinaryResources.GetDouble(11) * MySection.SideFlangeH
					lsideflange /= BinaryResources.GetDouble(15)

					If LeftRight = True Then
						ReDim xx(0 To BinaryResources.GetInt(14) - 1)
						xx(0).X = x + xaxonia
						xx(0).Y = z
						xx(1).X = xx(0).X - Math.Max(zaxonia, MySection.SideFlangeH * L)
						xx(1).Y = xx(0).Y
						xx(BinaryResources.GetInt(3)).Y = xx(1).Y + MySection.tSkin * dz
						xx(BinaryResources.GetInt(3)).X = xx(1).X
						xx(BinaryResources.GetInt(2)).X = xx(0).X - Math.Max(BinaryResources.GetDouble(11), MySection.tSkin * L)
						xx(BinaryResources.GetInt(2)).Y = xx(BinaryResources.GetInt(3)).Y
						xx(BinaryResources.GetInt(15)).X = xx(BinaryResources.GetInt(2)).X
						xx(BinaryResources.GetInt(15)).Y = xx(0).Y + (MySection.SideFlangeH * dz)
						xx(BinaryResources.GetInt(16)).X = xx(1).X
						xx(BinaryResources.GetInt(16)).Y = xx(BinaryResources.GetInt(3)).Y + (lsideflange * dz)
						xx(BinaryResources.GetInt(17)).X = xx(BinaryResources.GetInt(2)).X
						xx(BinaryResources.GetInt(17)).Y = xx(BinaryResources.GetInt(3)).Y + (BinaryResources.GetDouble(11) * lsideflange * dz)
						xx(BinaryResources.GetInt(18)).X = xx(1).X
						xx(BinaryResources.GetInt(18)).Y = xx(BinaryResources.GetInt(3)).Y + (BinaryResources.GetDouble(43) * lsideflange * dz)
						xx(BinaryResources.GetInt(19)).X = xx(BinaryResources.GetInt(2)).X
						xx(BinaryResources.GetInt(19)).Y = z + (MySection.Width - MySection.SideFlangeH) * dz
						xx(BinaryResources.GetInt(20)).X = xx(BinaryResources.GetInt(2)).X
						xx(BinaryResources.GetInt(20)).Y = xx(0).Y + (MySection.Width - MySection.tSkin) * dz
						xx(BinaryResources.GetInt(21)).X = xx(1).X
						xx(BinaryResources.GetInt(21)).Y = xx(BinaryResources.GetInt(20)).Y
						xx(BinaryResources.GetInt(22)).X = xx(1).X
						xx(BinaryResources.GetInt(22)).Y = z + (MySection.Width * dz)
						xx(BinaryResources.GetInt(23)).X = xx(0).X
						xx(BinaryResources.GetInt(23)).Y = xx(BinaryResources.GetInt(22)).Y
						xx(BinaryResources.GetInt(24)).X = xx(0).X
						xx(BinaryResources.GetInt(24)).Y = xx(BinaryResources.GetInt(19)).Y
						xx(BinaryResources.GetInt(25)).Y = xx(BinaryResources.GetInt(18)).Y
						' Here the thickness is added, moving back toward xx(0); the mirrored
						' branch subtracts it, so the inner return faces the wall in both
						' directions.
						xx(BinaryResources.GetInt(25)).X = xx(BinaryResources.GetInt(18)).X + Math.Max(BinaryResources.GetDouble(11), MySection.tSkin * L)
						xx(BinaryResources.GetInt(26)).Y = xx(BinaryResources.GetInt(17)).Y
						xx(BinaryResources.GetInt(26)).X = xx(0).X
						xx(BinaryResources.GetInt(27)).Y = xx(BinaryResources.GetInt(16)).Y
						xx(BinaryResources.GetInt(27)).X = xx(BinaryResources.GetInt(25)).X
						xx(BinaryResources.GetInt(28)).Y = xx(BinaryResources.GetInt(15)).Y
						xx(BinaryResources.GetInt(28)).X = xx(0).X

					Else
						ReDim xx(0 To BinaryResources.GetInt(14) - 1)
						xx(0).X = x
						xx(0).Y = z
						xx(1).X = x + Math.Max(zaxonia, MySection.SideFlangeH * L)
						xx(1).Y = xx(0).Y
						xx(BinaryResources.GetInt(3)).Y = xx(1).Y + MySection.tSkin * dz
						xx(BinaryResources.GetInt(3)).X = xx(1).X
						xx(BinaryResources.GetInt(2)).X = x + Math.Max(BinaryResources.GetDouble(11), MySection.tSkin * L)
						xx(BinaryResources.GetInt(2)).Y = xx(BinaryResources.GetInt(3)).Y
						xx(BinaryResources.GetInt(15)).X = xx(BinaryResources.GetInt(2)).X
						xx(BinaryResources.GetInt(15)).Y = xx(0).Y + (MySection.SideFlangeH * dz)
						xx(BinaryResources.GetInt(16)).X = xx(1).X
						xx(BinaryResources.GetInt(16)).Y = xx(BinaryResources.GetInt(3)).Y + (lsideflange * dz)
						xx(BinaryResources.GetInt(17)).X = xx(BinaryResources.GetInt(2)).X
						xx(BinaryResources.GetInt(17)).Y = xx(BinaryResources.GetInt(3)).Y + (BinaryResources.GetDouble(11) * lsideflange * dz)
						xx(BinaryResources.GetInt(18)).X = xx(1).X
						xx(BinaryResources.GetInt(18)).Y = xx(BinaryResources.GetInt(3)).Y + (BinaryResources.GetDouble(43) * lsideflange * dz)
						xx(BinaryResources.GetInt(19)).X = xx(BinaryResources.GetInt(2)).X
						xx(BinaryResources.GetInt(19)).Y = z + (MySection.Width - MySection.SideFlangeH) * dz
						xx(BinaryResources.GetInt(20)).X = xx(BinaryResources.GetInt(2)).X
						xx(BinaryResources.GetInt(20)).Y = xx(0).Y + (MySection.Width - MySection.tSkin) * dz
						xx(BinaryResources.GetInt(21)).X = xx(1).X
						xx(BinaryResources.GetInt(21)).Y = xx(BinaryResources.GetInt(20)).Y
						xx(BinaryResources.GetInt(22)).X = xx(1).X
						xx(BinaryResources.GetInt(22)).Y = z + (MySection.Width * dz)
						xx(BinaryResources.GetInt(23)).X = xx(0).X
						xx(BinaryResources.GetInt(23)).Y = xx(BinaryResources.GetInt(22)).Y
						xx(BinaryResources.GetInt(24)).X = xx(0).X
						xx(BinaryResources.GetInt(24)).Y = xx(BinaryResources.GetInt(19)).Y
						xx(BinaryResources.GetInt(25)).Y = xx(BinaryResources.GetInt(18)).Y
						' This is the mirror of the LeftRight branch: the thickness is subtracted
						' because this outline grows rightward.
						xx(BinaryResources.GetInt(25)).X = xx(BinaryResources.GetInt(18)).X - Math.Max(BinaryResources.GetDouble(11), MySection.tSkin * L)
						xx(BinaryResources.GetInt(26)).Y = xx(BinaryResources.GetInt(17)).Y
						xx(BinaryResources.GetInt(26)).X = xx(0).X
						xx(BinaryResources.GetInt(27)).Y = xx(BinaryResources.GetInt(16)).Y
						xx(BinaryResources.GetInt(27)).X = xx(BinaryResources.GetInt(25)).X
						xx(BinaryResources.GetInt(28)).Y = xx(BinaryResources.GetInt(15)).Y
						xx(BinaryResources.GetInt(28)).X = xx(0).X

					End If

			End Select

			' Only Types 0 and 1 allocate points, so any other type draws nothing and only
			' disposes the path.
			If xx Is Nothing = False Then
				aa.AddLines(xx)
				aa.CloseFigure()

				gx.FillPath(brushwall, aa)
				gx.DrawPath(pnblack_, aa)

				' Assigning to Integer rounds the bolt size in pixels. Bolts are drawn only when
				' this reaches a stored minimum, and only for Type 1.
				Dim ldxbolt As Integer = MySection.MyBolt.Diam * L
				If ldxbolt >= BinaryResources.GetInt(3) Then
					Dim xxm As Integer
					Select Case MySection.Type
						Case 1
							' The bolt sits BoltDist in from xx(0), less a stored fraction of its
							' diameter, measured in the same direction the outline grows.
							If LeftRight = False Then xxm = xx(0).X + (MySection.BoltDist - MySection.MyBolt.Diam * BinaryResources.GetDouble(17)) * L Else xxm = xx(0).X - (MySection.BoltDist - MySection.MyBolt.Diam * BinaryResources.GetDouble(17)) * L
							' Two squares are drawn: one just inside the first flange and one
							' ending at the inner face of the far flange.
							gx.FillRectangle(Brushes.Black, xxm, xx(BinaryResources.GetInt(3)).Y, ldxbolt, ldxbolt)
							gx.FillRectangle(Brushes.Black, xxm, xx(BinaryResources.GetInt(16)).Y - ldxbolt, ldxbolt, ldxbolt)

					End Select
				End If

			End If

			' The path is disposed on every route out, including when nothing was drawn.
			aa.Dispose()


		End Sub


		''' <summary>
		''' Draws the plan outline of a sheet section. k holds the across offsets and ki the along
		''' offsets, both scaled by expar.Span; the pair may be rotated, then is mapped to pixels
		''' with Y inverted (z - ki * dz). Types 0 and 1 share the same outline here.
		''' </summary>
		Public Shared Sub DrawCorrugatedSheetingSectionPlan(ByRef gx As Graphics, ByRef x As Double, ByRef z As Double, ByRef MySection As SectionLibrary.SheetSection, ByRef expar As ProjectInfoHelper.ProjectInfo2, ByRef dz As Double, ByVal LeftRight As Boolean, ByRef pnblack_ As Pen, ByRef brushwall As System.Drawing.Brush, ByRef zaxonia As Integer, ByRef xaxonia As Integer, ByRef mrot As Double)
			Dim xx() As PointF
			Dim yy() As Point
			Dim k() As Double = Nothing
			Dim ki() As Double = Nothing
			Dim aa As New Drawing2D.GraphicsPath

			Select Case MySection.Type

				Case 0, 1
					ReDim xx(0 To BinaryResources.GetInt(19) - 1)
					ReDim k(0 To BinaryResources.GetInt(19) - 1)
					ReDim ki(0 To BinaryResources.GetInt(19) - 1)

					k(0) = 0
					k(1) = MySection.SideFlangeH * expar.Span
					k(BinaryResources.GetInt(3)) = k(1)
					k(BinaryResources.GetInt(2)) = MySection.tSkin * expar.Span
					k(BinaryResources.GetInt(15)) = k(BinaryResources.GetInt(2))
					k(BinaryResources.GetInt(16)) = k(1)
					k(BinaryResources.GetInt(17)) = k(1)
					k(BinaryResources.GetInt(18)) = k(0)

					ki(0) = 0
					ki(1) = 0
					ki(BinaryResources.GetInt(3)) = MySection.tSkin * expar.Span
					ki(BinaryResources.GetInt(2)) = ki(BinaryResources.GetInt(3))
					ki(BinaryResources.GetInt(15)) = (MySection.Length - MySection.tSkin) * expar.Span
					ki(BinaryResources.GetInt(16)) = ki(BinaryResources.GetInt(15))
					ki(BinaryResources.GetInt(17)) = MySection.Length * expar.Span
					ki(BinaryResources.GetInt(18)) = ki(BinaryResources.GetInt(17))

			End Select

			' For other types k stays Nothing; the path is disposed and nothing is drawn.
			If k Is Nothing Then
				aa.Dispose()
				Return
			End If

			Dim Xfinal As Integer
			Dim Yfinal As Integer
			If mrot <> 0 Then
				'RotationAngle
				Dim dxx As Double = mrot * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
				Dim alpha As Double = 0
				Dim beta As Double = 0
				Dim gamma As Double = GeometryHelpers.ToRadians(dxx)
				GeometryHelpers.Rotate_CoordinatesMult(k, ki, alpha, beta, gamma)

			End If

			Xfinal = x + k(0) * dz
			Yfinal = z - ki(0) * dz

			' yy has the same stored size as k, so the loop over k fills every pixel point.
			ReDim yy(0 To BinaryResources.GetInt(19) - 1)

			For ll = 0 To k.GetUpperBound(0)
				yy(ll).X = x + k(ll) * dz
				yy(ll).Y = z - ki(ll) * dz
			Next

			aa.AddLines(yy)
			aa.CloseFigure()

			gx.FillPath(brushwall, aa)
			gx.DrawPath(pnblack_, aa)
			aa.Dispose()

		End Sub

		''' <summary>
		''' Loops over the supports and sends each to a drawing routine by Type: 0 tiebacks, 1
		''' struts, 2 rakers, 3 slabs, 4 fixed, 5 springs, 6 walers, 7 footings and 8 to 10 soil
		''' reinforcement. Other types are skipped. Geometry is fetched by the support's Index from
		''' the ThisGeometry collection chosen by type and StrutSectionType.
		''' </summary>
		Public Shared Sub DrawSupports(ByRef gx As Graphics, ByRef externalsupports As List(Of SoilReinforcement.Support), ByRef expar As GraphDrawing2.GraphSettings, ByRef DrawingData As ProjectInfoHelper.ProjectInfo2, ByVal x As Integer, ByVal z As Integer, ByVal dz As Double, ByRef numstage As Integer, ByRef _ShowOCR As Boolean, ByRef dx As Integer, ByRef islayer As Boolean, ByRef i_layer1 As Integer, ByRef expf As Font, ByRef core_ As SummaryTableBuilder.DesignSection, ByRef _highlighValue As Boolean, ByRef ShowSoilReinf As Boolean, ByRef ThisGeometry As CountryLookup.ProjectModel)

			Dim dxx As Double

			' An empty list returns before the shared-link pass as well.
			If externalsupports.Count = 0 Then Exit Sub

			Dim ii, iii As Integer
			iii = externalsupports.Count - 1
			' dxx is at least PressureUnitScale. When ShowTextBoxes is on, it is replaced by a
			' stored constant and supports inactive at numstage are skipped; with it off, inactive
			' supports are still drawn.
			dxx = Math.Max(UnitConversions.PressureUnitScale, dx)
			For ii = 0 To iii

				If UnitConversions.ShowTextBoxes = True Then
					dxx = BinaryResources.GetDouble(91)
					If externalsupports(ii).IsActive(numstage) = False Then Continue For
				End If

				Select Case externalsupports(ii).Type

					Case = 0
						'tiebacks
						If externalsupports(ii).IsHelicalAnchor And CodeTables.IsPileCheckEnabled Then Continue For
						DrawTieback(gx, externalsupports(ii), ThisGeometry.Slots(externalsupports(ii).Index), numstage, x, z, expar, DrawingData, _ShowOCR, dxx, islayer, i_layer1, expf, ShowSoilReinf, core_)
					Case = 1
						'struts
						Select Case externalsupports(ii).StrutSectionType
							Case = 0
								DrawStrut(gx, externalsupports(ii), ThisGeometry.Corners(externalsupports(ii).Index), numstage, x, z, expar, DrawingData, _ShowOCR, dxx, islayer, i_layer1, expf, core_)
							Case = 1
								' StrutSectionType 1 hands drawing to the strut object from
								' Hangers, for both struts and rakers, passing the support's pile
								' path.
								Dim mys As StrutModel.Strut = ThisGeometry.Hangers(externalsupports(ii).Index)
								mys.DrawStrutSupport(gx, externalsupports(ii), numstage, x, z, expar, DrawingData, _ShowOCR, dxx, islayer, i_layer1, expf, core_, externalsupports(ii).PileModel.Path)
							Case = 2
								DrawStrut(gx, externalsupports(ii), ThisGeometry.Stiffeners(externalsupports(ii).Index), numstage, x, z, expar, DrawingData, _ShowOCR, dxx, islayer, i_layer1, expf, core_)
						End Select
					Case = 2
						'rakers
						Select Case externalsupports(ii).StrutSectionType
							Case = 0
								DrawRaker(gx, externalsupports(ii), ThisGeometry.Corners(externalsupports(ii).Index), numstage, x, z, expar, DrawingData, _ShowOCR, dxx, islayer, i_layer1, expf, core_)
							Case = 1
								Dim mys As StrutModel.Strut = ThisGeometry.Hangers(externalsupports(ii).Index)
								mys.DrawStrutSupport(gx, externalsupports(ii), numstage, x, z, expar, DrawingData, _ShowOCR, dxx, islayer, i_layer1, expf, core_, externalsupports(ii).PileModel.Path)
							Case = 2
								DrawRaker(gx, externalsupports(ii), ThisGeometry.Stiffeners(externalsupports(ii).Index), numstage, x, z, expar, DrawingData, _ShowOCR, dxx, islayer, i_layer1, expf, core_)
						End Select
					Case = 3
						'slabs
						DrawFloorSlab(gx, externalsupports(ii), ThisGeometry.Slabs(externalsupports(ii).Index), numstage, x, z, expar, DrawingData, dz, _ShowOCR, dxx, islayer, i_layer1, expf)
					Case = 4
						'fixed Support
						DrawFixedSupport(gx, externalsupports(ii), numstage, x, z, expar, DrawingData, _ShowOCR, dxx)
					Case = 5
						'Springs
						DrawSpringSupport(gx, externalsupports(ii), numstage, x, z, expar, DrawingData, _ShowOCR, dxx)
					Case = 6
						'Waler support drawing
						DrawWaleSupport(gx, externalsupports(ii), numstage, x, z, expar, DrawingData, _ShowOCR, dxx, core_, islayer, UnitConversions.IsMetric, UnitConversions.IsSolving, _highlighValue, ThisGeometry)
					Case = 7
						'Footing as support
						externalsupports(ii).Footing.Element.MyPile.X = externalsupports(ii).BaseOffset
						externalsupports(ii).Footing.Element.MyPile.Z = externalsupports(ii).Elevation
						externalsupports(ii).Footing.DrawSide(gx, expar, numstage, x, z, DrawingData, ThisGeometry.NonHelicalSections, ThisGeometry.ExtraSettings, _ShowOCR, dxx, expf, i_layer1, externalsupports(ii).IsActive(numstage), False)
						DrawSupportStressCheck(gx, externalsupports(ii), numstage, x, z, expar, DrawingData, _ShowOCR, dxx, islayer, i_layer1, expf, ShowSoilReinf, core_)

					Case 8, 9, 10
						DrawSoilReinfSupport(gx, externalsupports(ii), numstage, x, z, expar, DrawingData, _ShowOCR, dxx, islayer, i_layer1, expf, ThisGeometry)
				End Select

			Next

			' A second pass runs over every index, including skipped supports, so all links are
			' drawn after and on top of the supports.
			For ii = 0 To iii
				DrawSupportSharedLoadLink(gx, ii, externalsupports, expar, DrawingData, x, z, numstage)
			Next

		End Sub


	End Class

End Module
