Partial Module WaveAnalysisModule
	Partial Public Class WaveAnalysisSettings
		Public Const DistanceCode0 As Integer = 0
		Public Const DistanceCode1 As Integer = 1
		Public Const DistanceCode2 As Integer = 2
		Public Const ArmorFamilyCode0 As Integer = 0

		''' <summary>
		''' In the wall variant, the left and right water levels are read at the wall, and each side
		''' whose water rises over its surface is marked. An overtopping estimate is stored in
		''' ValuesCe. Low-water or deep-water pressures are then written into the wall solver per
		''' side, with uplift in ValuesCc for the left and ValuesCd for the right. When
		''' WallDomainAvailable is set, the stage pressures are amplified at the end.
		''' </summary>
		Public Sub CalculateWavePressures(ByRef stageIndex As Integer, ByRef setWaveProcess As SummaryTableBuilder.DesignSection, ByRef wallIndex As Integer, ByRef word As FormulaFormatting.FractionBuilder, ByRef PrimaryWaveOutput As WallAnalysis.WallSolver, ByRef Environment As CountryLookup.ProjectModel, ByVal WallDomainAvailable As Boolean, ByRef doc As SoilCodeDefaults.SoilCodeSet, ByVal ReductionFactorAvailable As Boolean, ByVal eRF As Double)
			If Not DefaultFlag Then Exit Sub
			Dim stage As StageListHelpers.StageSettings = setWaveProcess.Walls(wallIndex).Stages(stageIndex)
			With stage
				Dim ElevLeft As Double = .GetSurfaceELleft()
				Dim ElevRight As Double = .GetSurfaceELright()
				' The usual exit when the active wall top is at or below the lower surface is
				' skipped when DesignMethod equals the resource value, so that design method
				' always proceeds.
				If .WallTopActive <= Math.Min(ElevRight, ElevLeft) AndAlso DesignMethod <> BinaryResources.GetInt(24) Then Exit Sub
				Dim WaterOffset As Double = BinaryResources.GetDouble(8)
				Dim eta_left As Double
				Dim eta_right As Double
				.GetLeftRightWaterElev(eta_left, eta_right, setWaveProcess.Walls(wallIndex).MyWall.X)
				word.Add_SimpleText("Left Water Surface Elevation (ηl) of Water Domain " & .Name)
				word.Add_SimpleEqual("ηl", "=", System.Math.Round(eta_left, BinaryResources.GetInt(2)), setWaveProcess.ProjectInfo.pan & "Maximum Water Surface Elevation Left (ηl)")
				word.Add_SimpleEqual("ηr", "=", System.Math.Round(eta_right, BinaryResources.GetInt(2)), setWaveProcess.ProjectInfo.pan & "Maximum Water Surface Elevation Right (ηr)")
				Dim NaBoveDomainLeft As Boolean = False
				Dim NaBoveDomainRight As Boolean = False
				' A side counts as wet when its water level plus WaterOffset exceeds the surface
				' elevation. Failing that, it counts as wet when the raw level exceeds a single
				' surface point: the point at the resource index on the left, and the point at
				' RightSurface's upper bound on the right.
				If eta_left + WaterOffset > ElevLeft Then
					NaBoveDomainLeft = BinaryResources.GetInt(0) <> 0
				ElseIf eta_left > .LeftSurface(BinaryResources.GetInt(1)).Y Then
					NaBoveDomainLeft = BinaryResources.GetInt(0) <> 0
				End If
				If eta_right + WaterOffset > ElevRight Then
					NaBoveDomainRight = BinaryResources.GetInt(0) <> 0
				ElseIf eta_right > .RightSurface(.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).Y Then
					NaBoveDomainRight = BinaryResources.GetInt(0) <> 0
				End If
				Dim eta As Double
				Dim rd As Double
				Dim eRFf As Integer
				Try
					eRFf = BinaryResources.GetInt(0)
					' The same precedence rule as in the footing variant applies here. eta and rd
					' stay at zero when no condition matches.
					If NaBoveDomainLeft And If(NaBoveDomainRight, 1, 0) = BinaryResources.GetInt(1) Then
						eta = eta_left
						rd = ElevLeft
						eRFf = -1
					End If
					If If(NaBoveDomainLeft, 1, 0) = BinaryResources.GetInt(1) And NaBoveDomainRight Then
						eta = eta_right
						rd = ElevRight
						eRFf = BinaryResources.GetInt(0)
					End If
					If NaBoveDomainLeft And NaBoveDomainRight Then
						If WaterTypeDirectionLeft(stage) > BinaryResources.GetInt(1) Then
							eta = eta_left
							rd = ElevLeft
							eRFf = -1
						Else
							eta = eta_right
							rd = ElevRight
							eRFf = BinaryResources.GetInt(0)
						End If
					End If
					' Any failure in OvertopFlowRate stores the fallback constant in ValuesCe for
					' this stage instead of propagating.
					PrimaryWaveOutput.ValuesCe(stageIndex) = OvertopFlowRate(stageIndex, setWaveProcess, wallIndex, eta, rd, word, eRFf, PrimaryWaveOutput.IndexesCf(stageIndex), Environment)
				Catch ex As Exception
					PrimaryWaveOutput.ValuesCe(stageIndex) = BinaryResources.GetDouble(3)
				End Try
				If NaBoveDomainLeft Then
					Dim LeftType As Integer = WaterTypeDirectionLeft(stage)
					If LeftType <> 0 Then
						' Under that design method, a negative side type can be reset to the
						' resource value, depending on Side and the wave type for that side. The
						' reset type then also decides CheckField.
						If DesignMethod = BinaryResources.GetInt(24) AndAlso LeftType < BinaryResources.GetInt(1) Then
							Select Case Side
								Case BinaryResources.GetInt(0)
									If WaveType = 0 Then
										LeftType = BinaryResources.GetInt(0)
									End If
								Case BinaryResources.GetInt(2)
									If WaveTypeLeft = 0 Then
										LeftType = BinaryResources.GetInt(0)
									End If
							End Select
						End If
						Dim CheckField As Boolean = BinaryResources.GetInt(1) <> 0
						If LeftType = BinaryResources.GetInt(0) And DesignMethod = BinaryResources.GetInt(24) Then
							CheckField = BinaryResources.GetInt(0) <> 0
						End If
						' Pressures are generated only when CheckField ends up False.
						If Not CheckField Then
							Dim WaterSurfaceElevationLeft As Double
							Dim F5 As Double
							Dim F6 As Double
							Dim F7 As Double
							Dim F8 As Double
							Dim P2p As Double
							Dim F9 As Double
							Dim R18 As Double
							Dim W21p As Double
							Dim ZCreast As Double
							GenerateWavePressureBaseValues(stageIndex, setWaveProcess, wallIndex, eta_left, ElevLeft, word, -1, F5, F6, F7, F8, P2p, F9, WaterSurfaceElevationLeft, DesignMethod, ZCreast, R18, W21p, Environment)
							' Type -1 applies the low-water profile from the water level, the
							' surface elevation and the negated values, with uplift stored in
							' ValuesCc and scaled unless LowWaveBaseAssumeUplift is set. The
							' resource case applies the deep-water profile with R18 as uplift. Any
							' other type applies nothing.
							Select Case LeftType
								Case -1
									If word IsNot Nothing Then word.Add_SimpleText("<b>Apply Low Water Parallel</b> Condition")
									ApplyWavePressuresLeft(stageIndex, PrimaryWaveOutput, eta_left, WaterSurfaceElevationLeft, F7, -F9, -ZCreast)
									If Not LowWaveBaseAssumeUplift Then
										W21p *= BinaryResources.GetDouble(3)
									End If
									PrimaryWaveOutput.ValuesCc(stageIndex) = W21p
								Case BinaryResources.GetInt(0)
									If word IsNot Nothing Then word.Add_SimpleText("<b>Apply Deep Water Parallel</b> condition")
									ApplyWavePressuresLeft(stageIndex, PrimaryWaveOutput, F5, F6, F7, F8, P2p)
									PrimaryWaveOutput.ValuesCc(stageIndex) = R18
							End Select
						End If
					End If
				End If
				If NaBoveDomainRight Then
					Dim RightType As Integer = WaterTypeDirectionRight(stage)
					If RightType <> 0 Then
						If DesignMethod = BinaryResources.GetInt(24) AndAlso RightType < BinaryResources.GetInt(1) Then
							Select Case Side
								Case BinaryResources.GetInt(3)
									If WaveType = 0 Then
										RightType = BinaryResources.GetInt(0)
									End If
								Case BinaryResources.GetInt(2)
									If WaveTypeRight = 0 Then
										RightType = BinaryResources.GetInt(0)
									End If
							End Select
						End If
						Dim CheckField As Boolean = BinaryResources.GetInt(1) <> 0
						If RightType = BinaryResources.GetInt(0) And DesignMethod = BinaryResources.GetInt(24) Then
							CheckField = BinaryResources.GetInt(0) <> 0
						End If
						If Not CheckField Then
							Dim F5 As Double
							Dim F6 As Double
							Dim F7 As Double
							Dim F8 As Double
							Dim P2p As Double
							Dim F9 As Double
							Dim WaterSurfaceElevationRight As Double
							Dim R18 As Double
							Dim W21p As Double
							Dim ZCreast As Double
							GenerateWavePressureBaseValues(stageIndex, setWaveProcess, wallIndex, eta_right, ElevRight, word, BinaryResources.GetInt(0), F5, F6, F7, F8, P2p, F9, WaterSurfaceElevationRight, DesignMethod, ZCreast, R18, W21p, Environment)
							Select Case RightType
								Case -1
									If word IsNot Nothing Then word.Add_SimpleText("<b>Apply Low Water Parallel</b> Condition")
									ApplyWavePressuresRight(stageIndex, PrimaryWaveOutput, eta_right, WaterSurfaceElevationRight, F7, -F9, -ZCreast)
									If Not LowWaveBaseAssumeUplift Then
										W21p *= BinaryResources.GetDouble(3)
									End If
									PrimaryWaveOutput.ValuesCd(stageIndex) = W21p
								Case BinaryResources.GetInt(0)
									If word IsNot Nothing Then word.Add_SimpleText("<b>Apply Deep Water Parallel</b> condition")
									ApplyWavePressuresRight(stageIndex, PrimaryWaveOutput, F5, F6, F7, F8, P2p)
									PrimaryWaveOutput.ValuesCd(stageIndex) = R18
							End Select
						End If
					End If
				End If
				' The amplification factor comes from the load case at the resource index and is
				' divided by eRF when ReductionFactorAvailable is set. AmplifyStageWavePressures
				' receives both the factor and its direct copy.
				If WallDomainAvailable Then
					Dim AF As Double = doc.Cases(BinaryResources.GetInt(1)).ReturnWaveFactorUnfavorable(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)
					Dim AF_Direct As Double = AF
					If ReductionFactorAvailable Then
						AF *= BinaryResources.GetDouble(9) / eRF
						AF_Direct *= BinaryResources.GetDouble(9) / eRF
					End If
					If word IsNot Nothing Then word.Add_SimpleEqual("γs", "=", System.Math.Round(AF, BinaryResources.GetInt(2)), "Seismic Wall Pressure Amplification")
					AmplifyStageWavePressures(AF, AF_Direct, PrimaryWaveOutput, stageIndex)
				End If
			End With
		End Sub

		''' <summary>
		''' Maps Side and the relevant wave type to -1, the resource integer or the resource side
		''' marker. A combination that no branch covers leaves the Integer result at its default 0,
		''' which the callers treat as no pressure on that side. Select Case takes the first
		''' matching Case, so the literal 0 is tested before the resource case.
		''' </summary>
		Public Function WaterTypeDirectionLeft(ByRef WallDomain As StageListHelpers.StageSettings) As Integer
			Select Case Me.Side
				Case 0
					If WallDomain.DR_Side <= BinaryResources.GetInt(1) Then
						WaterTypeDirectionLeft = BinaryResources.GetInt(0)
					Else
						WaterTypeDirectionLeft = -1
					End If
				Case 1
					Select Case Me.WaveType
						Case 0
							WaterTypeDirectionLeft = -1
						Case BinaryResources.GetInt(0)
							WaterTypeDirectionLeft = BinaryResources.GetInt(0)
					End Select
				Case 2
					WaterTypeDirectionLeft = BinaryResources.GetInt(1)
				Case 3
					Select Case Me.WaveTypeLeft
						Case 0
							WaterTypeDirectionLeft = -1
						Case BinaryResources.GetInt(0)
							WaterTypeDirectionLeft = BinaryResources.GetInt(0)
					End Select
			End Select
		End Function

		''' <summary>
		''' Mirror of WaterTypeDirectionLeft: for Side 0 the same DR_Side test picks the opposite
		''' value, and Sides 1 and 2 swap roles, with WaveTypeRight used for Side 3.
		''' </summary>
		Public Function WaterTypeDirectionRight(ByVal WallDomain As StageListHelpers.StageSettings) As Integer
			Select Case Me.Side
				Case 0
					If WallDomain.DR_Side <= BinaryResources.GetInt(1) Then
						WaterTypeDirectionRight = -1
					Else
						WaterTypeDirectionRight = BinaryResources.GetInt(0)
					End If
				Case 1
					WaterTypeDirectionRight = BinaryResources.GetInt(1)
				Case 2
					Select Case Me.WaveType
						Case 0
							WaterTypeDirectionRight = -1
						Case BinaryResources.GetInt(0)
							WaterTypeDirectionRight = BinaryResources.GetInt(0)
					End Select
				Case 3
					Select Case Me.WaveTypeRight
						Case 0
							WaterTypeDirectionRight = -1
						Case BinaryResources.GetInt(0)
							WaterTypeDirectionRight = BinaryResources.GetInt(0)
					End Select
			End Select
		End Function
	End Class
End Module
