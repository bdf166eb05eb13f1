Imports System.Math

Partial Module PileAnalysisModule4
	Partial Public Class PileAnalyzer
		Public Sub CalculateRatiosAndPassLoads(ByRef LoadGroup As Loads.LoadGroup, ByRef GCRatioReports As FormulaFormatting.FractionBuilder(), ByRef PassedProject As SummaryTableBuilder.DesignSection, IsEarthQuakeGroup As Boolean, ByRef PassedFoundation As CodeTables.PileModel, ByRef MarginOfSafetyResults As PileResultCopier.PileAnalysis, ByRef AnchorAssignment As List(Of PileAnalysisModule3.PileAnalysisSettings), ByRef LoadGroupResultsRequiredAxial As SummaryTableBuilder.LoadCalculator)
			'Initial Geotechniacl
			MarginOfSafetyResults.StressCheckMax = 0
			MarginOfSafetyResults.CriticalCompression = 0
			If IsEarthQuakeGroup = False Then
				MarginOfSafetyResults.CriticalStructural = 0
			End If
			MarginOfSafetyResults.CriticalTension = 0
			MarginOfSafetyResults.CriticalTotal = 0
			MarginOfSafetyResults.StressCheckMaxIndex = 0
			MarginOfSafetyResults.CriticalCompressionIndex = 0
			MarginOfSafetyResults.CriticalStructuralIndex = 0
			MarginOfSafetyResults.CriticalTensionIndex = 0
			MarginOfSafetyResults.CriticalTotalIndex = 0

			For i As Integer = 0 To MarginOfSafetyResults.IsActive.GetUpperBound(0)
				Dim IndexInAnchorAssignment As Integer = Min(i, AnchorAssignment.Count - 1)
				Dim UseMobAxialForSTRcheckAxial As Boolean = AnchorAssignment(IndexInAnchorAssignment).UseMobAxialForSTRcheckAxial
				GCRatioReports(i).Add_SimpleText("")
				MarginOfSafetyResults.Fx(i) = Max(LoadGroup.AxialPrimary(i), 0)
				MarginOfSafetyResults.Deflection(i) = Min(LoadGroup.AxialSecondary(i), 0)
				GCRatioReports(i).Add_SimpleEqual("Required Axial Load", "F<sub>x</sub>", Math.Round(MarginOfSafetyResults.Fx(i), PassedProject.ProjectInfo.DecimalNumbers), PassedProject.ProjectInfo.UnitsForceLengthComma & "<sup>")
				GCRatioReports(i).Add_SimpleEqual("Required Axial Load", "F<sub>x,min</sub>", Math.Round(MarginOfSafetyResults.Deflection(i), PassedProject.ProjectInfo.DecimalNumbers), PassedProject.ProjectInfo.UnitsForceLengthComma & "<sup>")

				If LoadGroupResultsRequiredAxial Is Nothing = False Then
					If LoadGroupResultsRequiredAxial.Segments.Count > 0 Then
						AddTrapezoidalAxialLoadsToRequiredAxial(i, PassedProject, LoadGroupResultsRequiredAxial, MarginOfSafetyResults.Fx(i), MarginOfSafetyResults.Deflection(i))
						GCRatioReports(i).Add_SimpleEqual("Required Axial Load", "F<sub>x</sub>", Math.Round(MarginOfSafetyResults.Fx(i), PassedProject.ProjectInfo.DecimalNumbers), PassedProject.ProjectInfo.UnitsForceLengthComma & "<sup>")
						GCRatioReports(i).Add_SimpleEqual("Required Axial Load", "F<sub>x,min</sub>", Math.Round(MarginOfSafetyResults.Deflection(i), PassedProject.ProjectInfo.DecimalNumbers), PassedProject.ProjectInfo.UnitsForceLengthComma & "<sup>")
					End If
				End If

				'Add Pile Weight and Cap Weight To Line Load
				Dim LinePileWeightPerFt As Double
				If AnchorAssignment(IndexInAnchorAssignment).IncludePileWeight = 1 AndAlso UseMobAxialForSTRcheckAxial = False Then
					'Pile Weight
					LinePileWeightPerFt = Return_DesignPileWeight(0, PassedProject, 1, GCRatioReports(i), 0, PassedFoundation)
					MarginOfSafetyResults.Fx(i) += LinePileWeightPerFt
					GCRatioReports(i).Add_TwoParameterAdd("Required Axial Load", "F<sub>x</sub>", "Required Axial Load", "W<sub>pile</sub>", "Required Axial Load", "F<sub>x</sub>", Math.Round(MarginOfSafetyResults.Fx(i), PassedProject.ProjectInfo.DecimalNumbers), PassedProject.ProjectInfo.UnitsForceLengthComma & "<sup>")
					MarginOfSafetyResults.Deflection(i) += LinePileWeightPerFt
					GCRatioReports(i).Add_TwoParameterAdd("Required Axial Load", "F<sub>x,min</sub>", "Required Axial Load", "W<sub>pile</sub>", "Required Axial Load", "F<sub>x</sub>", Math.Round(MarginOfSafetyResults.Deflection(i), PassedProject.ProjectInfo.DecimalNumbers), PassedProject.ProjectInfo.UnitsForceLengthComma & "<sup>")

				End If
				'Geotechnical Check
				If MarginOfSafetyResults.PallGEO(i) > 0 Then
					MarginOfSafetyResults.l(i) = Max(MarginOfSafetyResults.Fx(i), 0) / MarginOfSafetyResults.PallGEO(i)
					GCRatioReports(i).Add_TwoParameterFractionExtended("Max Ratio", "β<sub>GC</sub>", "Required Axial Load", "F<sub>x</sub>", "", "", "", "", Math.Round(MarginOfSafetyResults.l(i), 2), "", Math.Round(MarginOfSafetyResults.Fx(i), PassedProject.ProjectInfo.DecimalNumbers), 0, 0, Math.Round(MarginOfSafetyResults.PallGEO(i), PassedProject.ProjectInfo.DecimalNumbers))
				Else
					GCRatioReports(i).Add_SimpleEqual("Max Ratio", "β<sub>GC</sub>", "N/A", "Positive")
					MarginOfSafetyResults.l(i) = 99.9999
				End If

				If MarginOfSafetyResults.u(i) > 0 Then
					MarginOfSafetyResults.m(i) = System.Math.Abs(Min(MarginOfSafetyResults.Deflection(i), 0)) / MarginOfSafetyResults.u(i)
					GCRatioReports(i).Add_TwoParameterFractionExtended("Max Ratio", "β<sub>minGC</sub>", "Required Axial Load", "F<sub>x,min</sub>", "", "", "", "", Math.Round(MarginOfSafetyResults.m(i), 2), "", Math.Round(System.Math.Abs(Min(MarginOfSafetyResults.Deflection(i), 0)), PassedProject.ProjectInfo.DecimalNumbers), 0, 0, Math.Round(MarginOfSafetyResults.u(i), PassedProject.ProjectInfo.DecimalNumbers))
				ElseIf PassedFoundation.GeneralType = 3 Then
					'do nothing no reduction in uplift from weight
				Else
					GCRatioReports(i).Add_SimpleEqual("Max Ratio", "β<sub>minGC</sub>", "N/A", "Negative")
					MarginOfSafetyResults.m(i) = 99.9999
				End If

				MarginOfSafetyResults.CompressionCheck(i) = System.Math.Max(MarginOfSafetyResults.l(i), MarginOfSafetyResults.m(i))
				If UseMobAxialForSTRcheckAxial = False Then
					'Structural Check
					'Compression Structrual Check
					If MarginOfSafetyResults.PallSTR(i) > 0 Then
						Dim IncludeExternalRCforCompression As Boolean = True
						Dim IndexOfPointInRC As Integer = -1
						If PassedFoundation.GeneralType = 1 AndAlso (CountryLookup.HelicalAnchors(PassedFoundation.Index).HasExternalRC = True And PassedFoundation.Lexternal > 0) Then
							'Helical Piers
							IndexOfPointInRC = MarginOfSafetyResults.FindPointIndexFromTop(i, PassedFoundation.Lexternal)
							If IndexOfPointInRC >= 0 Then
								IncludeExternalRCforCompression = False
							End If
						End If
						If IncludeExternalRCforCompression = True Then
							MarginOfSafetyResults.o(i) = Max(MarginOfSafetyResults.Fx(i), 0) / MarginOfSafetyResults.PallSTR(i)
							GCRatioReports(i).Add_TwoParameterFractionExtended("Max Ratio", "β<sub>STR</sub>", "Required Axial Load", "F<sub>x</sub>", "", "", "", "", Math.Round(MarginOfSafetyResults.o(i), 2), "", Math.Round(System.Math.Max(MarginOfSafetyResults.Fx(i), 0), PassedProject.ProjectInfo.DecimalNumbers), 0, 0, Math.Round(MarginOfSafetyResults.PallSTR(i), PassedProject.ProjectInfo.DecimalNumbers))
						Else
							GCRatioReports(i).Add_SimpleText("F<sub>x</sub> less than compresisve capacity above the bottom of soil. Check axial capacities in detail report.")
							Dim MaxCompressiveStrength = Math.Max(MarginOfSafetyResults.Fx(i), 0)
							Dim BottomOfSoilPcap As Double = MarginOfSafetyResults.StressPoints(i).PYpileRES(0).Pcap
							GCRatioReports(i).Add_SimpleEqual("", "P<sub>cap</sub>", Math.Round(MarginOfSafetyResults.StressPoints(i).PYpileRES(0).Pcap, PassedProject.ProjectInfo.DecimalNumbers), PassedProject.ProjectInfo.UnitsForceLengthComma & "<sup>")
							If BottomOfSoilPcap = 0 Then BottomOfSoilPcap = MarginOfSafetyResults.PallSTR(i)
							Dim MaxComp1 As Double = MaxCompressiveStrength / BottomOfSoilPcap
							GCRatioReports(i).Add_TwoParameterFractionExtended("Max Ratio", "β<sub>STR</sub>", "Required Axial Load", "", "", "", "P<sub>cap</sub>", "", Math.Round(MaxComp1, 2), "", Math.Round(System.Math.Max(MarginOfSafetyResults.Fx(i), 0), PassedProject.ProjectInfo.DecimalNumbers), 0, 0, Math.Round(BottomOfSoilPcap, PassedProject.ProjectInfo.DecimalNumbers))

							Dim PaxialTopSoil As Double = MarginOfSafetyResults.StressPoints(i).PYpileRES(IndexOfPointInRC).Paxial
							If IndexOfPointInRC > 0 Then
								PaxialTopSoil = Max(PaxialTopSoil, MarginOfSafetyResults.StressPoints(i).PYpileRES(IndexOfPointInRC - 1).Paxial)
							End If
							GCRatioReports(i).Add_SimpleEqual("Required Axial Load", "P<sub>top-of-ground</sub>", Math.Round(PaxialTopSoil, PassedProject.ProjectInfo.DecimalNumbers), PassedProject.ProjectInfo.UnitsForceLengthComma & "<sup>")
							GCRatioReports(i).Add_SimpleEqual("", "P<sub>a</sub>", Math.Round(MarginOfSafetyResults.PallSTR(i), PassedProject.ProjectInfo.DecimalNumbers), PassedProject.ProjectInfo.UnitsForceLengthComma & "<sup>")
							Dim MaxComp2 As Double = PaxialTopSoil / MarginOfSafetyResults.PallSTR(i)
							GCRatioReports(i).Add_TwoParameterFractionExtended("Max Ratio", "β<sub>STR</sub>", "Required Axial Load", "", "", "", "P<sub>cap</sub>", "", Math.Round(MaxComp2, 2), "", Math.Round(System.Math.Max(PaxialTopSoil, 0), PassedProject.ProjectInfo.DecimalNumbers), 0, 0, Math.Round(MarginOfSafetyResults.PallSTR(i), PassedProject.ProjectInfo.DecimalNumbers))

							MarginOfSafetyResults.o(i) = System.Math.Max(MaxComp1, MaxComp2)
							GCRatioReports(i).Add_TwoParameterMaxComma("Max Ratio", "β<sub>STR</sub>", "max", "(", "max", "", Math.Round(MarginOfSafetyResults.o(i), 2), ", 0)")
						End If
					Else
						MarginOfSafetyResults.o(i) = 99.9999
						GCRatioReports(i).Add_SimpleEqual("Max Ratio", "β<sub>STR</sub>", "N/A", "Positive")
					End If
					If MarginOfSafetyResults.PallSTR(i) > 0 Then
						MarginOfSafetyResults.StrUpliftRatio(i) = System.Math.Abs(Min(MarginOfSafetyResults.Deflection(i), 0)) / MarginOfSafetyResults.w(i)
						GCRatioReports(i).Add_TwoParameterFractionExtended("Max Ratio", "β<sub>minSTR</sub>", "Required Axial Load", "F<sub>x,min</sub>", "", "", "", "", Math.Round(MarginOfSafetyResults.StrUpliftRatio(i), 2), "", Math.Round(System.Math.Max(System.Math.Abs(MarginOfSafetyResults.Deflection(i)), 0), PassedProject.ProjectInfo.DecimalNumbers), 0, 0, Math.Round(MarginOfSafetyResults.w(i), PassedProject.ProjectInfo.DecimalNumbers))
					Else
						MarginOfSafetyResults.StrUpliftRatio(i) = 99.9999
						GCRatioReports(i).Add_SimpleEqual("Max Ratio", "β<sub>minSTR</sub>", "N/A", "Positive")
					End If

					If IsEarthQuakeGroup = True Then
						Dim MaxSeismicuplift As Double = System.Math.Max(MarginOfSafetyResults.o(i), MarginOfSafetyResults.StrUpliftRatio(i))
						GCRatioReports(i).Add_TwoParameterMaxComma("Max Ratio", "β<sub>minSTRseismic</sub>", "max", "β<sub>minSTR</sub>", "max", "β<sub>STR</sub>", Math.Round(MaxSeismicuplift, 2), ", 0)")
						Dim FinalSeismicRatio As Double = System.Math.Max(MarginOfSafetyResults.n(i), MaxSeismicuplift)
						GCRatioReports(i).Add_TwoParameterMaxComma("Max Ratio", "β<sub>u,combined</sub>", "max", "(", "max", "", Math.Round(FinalSeismicRatio, 2), ", 0)")
						MarginOfSafetyResults.n(i) = FinalSeismicRatio
					Else
						MarginOfSafetyResults.n(i) = System.Math.Max(MarginOfSafetyResults.o(i), MarginOfSafetyResults.StrUpliftRatio(i))
						GCRatioReports(i).Add_TwoParameterMaxComma("Max Ratio", "β<sub>u,combined</sub>", "max", "β<sub>minSTR</sub>", "max", "β<sub>STR</sub>", Math.Round(MarginOfSafetyResults.n(i), 2), ", 0)")
					End If
					If MarginOfSafetyResults.n(i) >= MarginOfSafetyResults.CriticalStructural Then
						MarginOfSafetyResults.CriticalStructuralIndex = i
						MarginOfSafetyResults.CriticalStructural = System.Math.Max(MarginOfSafetyResults.CriticalStructural, MarginOfSafetyResults.n(i))
					End If

					MarginOfSafetyResults.StressCheck(i) = System.Math.Max(MarginOfSafetyResults.StressCheck(i), MarginOfSafetyResults.n(i))
				End If
				'NO MOB Structural
				MarginOfSafetyResults.CompressionCheck(i) = System.Math.Max(MarginOfSafetyResults.l(i), MarginOfSafetyResults.m(i))
				GCRatioReports(i).Add_TwoParameterMaxComma("Max Ratio", "β<sub>NOMOB</sub>", "max", "β<sub>minGC</sub>", "max", "β<sub>GC</sub>", Math.Round(MarginOfSafetyResults.CompressionCheck(i), 2), ", 0)")

				If MarginOfSafetyResults.CompressionCheck(i) >= MarginOfSafetyResults.CriticalCompression Then
					MarginOfSafetyResults.CriticalCompressionIndex = i
					MarginOfSafetyResults.CriticalCompression = System.Math.Max(MarginOfSafetyResults.CriticalCompression, MarginOfSafetyResults.CompressionCheck(i))
				End If

				If MarginOfSafetyResults.l(i) >= MarginOfSafetyResults.CriticalTension Then
					MarginOfSafetyResults.CriticalTensionIndex = i
					MarginOfSafetyResults.CriticalTension = System.Math.Max(MarginOfSafetyResults.l(i), MarginOfSafetyResults.CriticalTension)
				End If
				If MarginOfSafetyResults.m(i) > MarginOfSafetyResults.CriticalTotal Then
					MarginOfSafetyResults.CriticalTotalIndex = i
					MarginOfSafetyResults.CriticalTotal = MarginOfSafetyResults.m(i)
				End If
				If UseMobAxialForSTRcheckAxial = False Then
					MarginOfSafetyResults.StressCheck(i) = System.Math.Max(MarginOfSafetyResults.CompressionCheck(i), MarginOfSafetyResults.n(i))

					GCRatioReports(i).Add_TwoParameterMaxComma("Max Ratio", "β<sub>Max</sub>", "max", "β<sub>NOMOB</sub>", "max", "β<sub>u,combined</sub>", Math.Round(MarginOfSafetyResults.StressCheck(i), 2), ", 0)")
				Else
					MarginOfSafetyResults.StressCheck(i) = MarginOfSafetyResults.CompressionCheck(i)
					GCRatioReports(i).Add_SimpleEqual("Max Ratio", "β<sub>Max</sub>", Math.Round(MarginOfSafetyResults.StressCheck(i), 2), "Positive")
				End If

				If MarginOfSafetyResults.StressCheck(i) > MarginOfSafetyResults.StressCheckMax Then
					MarginOfSafetyResults.StressCheckMaxIndex = i
					MarginOfSafetyResults.StressCheckMax = System.Math.Max(MarginOfSafetyResults.StressCheckMax, MarginOfSafetyResults.StressCheck(i))
				End If
			Next

		End Sub

	End Class


End Module
