Imports System.Math

Partial Module PileAnalysisModule4
	Partial Public Class PileAnalyzer
		''' <summary>
		''' For every stage index in IsActive, active or not, this builds the required axial loads.
		''' Fx is non-negative compression and FxTension is non-positive tension, optionally raised
		''' by trapezoidal segments and pile weight. It divides each by its allowable to get
		''' geotechnical and structural ratios, combines them into StressCheck(i), and tracks the
		''' largest ratios with their stage index. GCRatioReports, the LoadGroup axial arrays and
		''' the result arrays need at least as many entries as IsActive. AnchorAssignment must not
		''' be empty.
		''' </summary>
		Public Sub CalculateRatiosAndPassLoads(ByRef LoadGroup As Loads.LoadGroup, ByRef GCRatioReports As FormulaFormatting.FractionBuilder(), ByRef designSection As SummaryTableBuilder.DesignSection, IsEarthQuakeGroup As Boolean, ByRef PassedFoundation As MOD_Helical.Helical_Pile, ByRef MarginOfSafetyResults As MOD_HelicalPileResults.HelicalPileResults, ByRef AnchorAssignment As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef LoadGroupResultsRequiredAxial As SummaryTableBuilder.LoadCalculator)
			'Initial Geotechniacl
			MarginOfSafetyResults.StressCheckMax = 0
			' The running maxima restart on every call. StressCheckMaxSTR is the exception: an
			' earthquake group keeps it, so the seismic pass builds on the maximum from the
			' earlier pass.
			MarginOfSafetyResults.StressCheckMaxGEO = 0
			If IsEarthQuakeGroup = False Then
				MarginOfSafetyResults.StressCheckMaxSTR = 0
			End If
			MarginOfSafetyResults.StressCheckMaxGEOcomp = 0
			MarginOfSafetyResults.StressCheckMaxGEOtension = 0
			MarginOfSafetyResults.iSTmaxCHK = 0
			MarginOfSafetyResults.iSTmaxGEO = 0
			MarginOfSafetyResults.iSTmaxSTR = 0
			MarginOfSafetyResults.iSTmaxGEOcomp = 0
			MarginOfSafetyResults.iSTmaxGEOtension = 0

			For i As Integer = 0 To MarginOfSafetyResults.IsActive.GetUpperBound(0)
				' Stages beyond the last settings entry reuse the last one. Example: stage 5 with
				' 3 entries uses index 2. An empty list gives -1 and throws.
				Dim IndexInAnchorAssignment As Integer = Min(i, AnchorAssignment.Count - 1)
				Dim UseMobAxialForSTRcheckAxial As Boolean = AnchorAssignment(IndexInAnchorAssignment).UseMobAxialForSTRcheckAxial
				GCRatioReports(i).Add_SimpleText("")
				' Compression demand is clamped at zero and tension demand at zero from above.
				' Example: primary -5 gives Fx 0, and secondary 12 gives FxTension 0.
				MarginOfSafetyResults.Fx(i) = Max(LoadGroup.AxialPrimary(i), 0)
				MarginOfSafetyResults.FxTension(i) = Min(LoadGroup.AxialSecondary(i), 0)
				GCRatioReports(i).Add_SimpleEqual("Required Axial Load", "F<sub>x</sub>", Math.Round(MarginOfSafetyResults.Fx(i), designSection.ProjectInfo.DecimalNumbers), designSection.ProjectInfo.UnitsForceLengthComma & "<sup>")
				GCRatioReports(i).Add_SimpleEqual("Required Axial Load", "F<sub>x,min</sub>", Math.Round(MarginOfSafetyResults.FxTension(i), designSection.ProjectInfo.DecimalNumbers), designSection.ProjectInfo.UnitsForceLengthComma & "<sup>")

				' Trapezoidal segments are added only when a calculator exists and has at least
				' one segment. The loads are then reported again with the new values.
				If LoadGroupResultsRequiredAxial Is Nothing = False Then
					If LoadGroupResultsRequiredAxial.Segments.Count > 0 Then
						AddTrapezoidalAxialLoadsToRequiredAxial(i, designSection, LoadGroupResultsRequiredAxial, MarginOfSafetyResults.Fx(i), MarginOfSafetyResults.FxTension(i))
						GCRatioReports(i).Add_SimpleEqual("Required Axial Load", "F<sub>x</sub>", Math.Round(MarginOfSafetyResults.Fx(i), designSection.ProjectInfo.DecimalNumbers), designSection.ProjectInfo.UnitsForceLengthComma & "<sup>")
						GCRatioReports(i).Add_SimpleEqual("Required Axial Load", "F<sub>x,min</sub>", Math.Round(MarginOfSafetyResults.FxTension(i), designSection.ProjectInfo.DecimalNumbers), designSection.ProjectInfo.UnitsForceLengthComma & "<sup>")
					End If
				End If

				'Add Pile Weight and Cap Weight To Line Load
				Dim LinePileWeightPerFt As Double
				' The same pile weight is added to both demands, unless mob axial is used for the
				' structural check. On negative tension it reduces uplift: -50 + 8 = -42. If the
				' result turns positive, the tension ratio below sees 0.
				If AnchorAssignment(IndexInAnchorAssignment).IncludePileWeight = 1 AndAlso UseMobAxialForSTRcheckAxial = False Then
					'Pile Weight
					LinePileWeightPerFt = Return_DesignPileWeight(0, designSection, 1, GCRatioReports(i), 0, PassedFoundation)
					MarginOfSafetyResults.Fx(i) += LinePileWeightPerFt
					GCRatioReports(i).Add_TwoParameterAdd("Required Axial Load", "F<sub>x</sub>", "Required Axial Load", "W<sub>pile</sub>", "Required Axial Load", "F<sub>x</sub>", Math.Round(MarginOfSafetyResults.Fx(i), designSection.ProjectInfo.DecimalNumbers), designSection.ProjectInfo.UnitsForceLengthComma & "<sup>")
					MarginOfSafetyResults.FxTension(i) += LinePileWeightPerFt
					GCRatioReports(i).Add_TwoParameterAdd("Required Axial Load", "F<sub>x,min</sub>", "Required Axial Load", "W<sub>pile</sub>", "Required Axial Load", "F<sub>x</sub>", Math.Round(MarginOfSafetyResults.FxTension(i), designSection.ProjectInfo.DecimalNumbers), designSection.ProjectInfo.UnitsForceLengthComma & "<sup>")

				End If
				'Geotechnical Check
				If MarginOfSafetyResults.PallGEO(i) > 0 Then
					' Example: Fx 80 with PallGEO 100 gives 0.8.
					MarginOfSafetyResults.StressCheckGEOcomp(i) = Max(MarginOfSafetyResults.Fx(i), 0) / MarginOfSafetyResults.PallGEO(i)
					GCRatioReports(i).Add_TwoParameterFractionExtended("Max Ratio", "β<sub>GC</sub>", "Required Axial Load", "F<sub>x</sub>", "", "", "", "", Math.Round(MarginOfSafetyResults.StressCheckGEOcomp(i), 2), "", Math.Round(MarginOfSafetyResults.Fx(i), designSection.ProjectInfo.DecimalNumbers), 0, 0, Math.Round(MarginOfSafetyResults.PallGEO(i), designSection.ProjectInfo.DecimalNumbers))
				Else
					GCRatioReports(i).Add_SimpleEqual("Max Ratio", "β<sub>GC</sub>", "N/A", "Positive")
					' When there is no positive allowable, the ratio is set to 99.9999. This value
					' then governs every maximum it takes part in.
					MarginOfSafetyResults.StressCheckGEOcomp(i) = 99.9999
				End If

				' When there is no positive tension allowable and GeneralType is 3, m(i) is not
				' assigned. It keeps whatever it held from an earlier call.
				If MarginOfSafetyResults.PallGEOtension(i) > 0 Then
					' Only the magnitude of negative tension counts. Example: FxTension -42 with
					' PallGEOtension 60 gives 0.7.
					MarginOfSafetyResults.m(i) = System.Math.Abs(Min(MarginOfSafetyResults.FxTension(i), 0)) / MarginOfSafetyResults.PallGEOtension(i)
					GCRatioReports(i).Add_TwoParameterFractionExtended("Max Ratio", "β<sub>minGC</sub>", "Required Axial Load", "F<sub>x,min</sub>", "", "", "", "", Math.Round(MarginOfSafetyResults.m(i), 2), "", Math.Round(System.Math.Abs(Min(MarginOfSafetyResults.FxTension(i), 0)), designSection.ProjectInfo.DecimalNumbers), 0, 0, Math.Round(MarginOfSafetyResults.PallGEOtension(i), designSection.ProjectInfo.DecimalNumbers))
				ElseIf PassedFoundation.GeneralType = 3 Then
					'do nothing no reduction in uplift from weight
				Else
					GCRatioReports(i).Add_SimpleEqual("Max Ratio", "β<sub>minGC</sub>", "N/A", "Negative")
					MarginOfSafetyResults.m(i) = 99.9999
				End If

				MarginOfSafetyResults.StressCheckGEO(i) = System.Math.Max(MarginOfSafetyResults.StressCheckGEOcomp(i), MarginOfSafetyResults.m(i))
				' With mob axial on, the whole structural block is skipped. StressCheckSTR(i) and
				' the STR maxima keep their earlier values.
				If UseMobAxialForSTRcheckAxial = False Then
					'Structural Check
					'Compression Structrual Check
					If MarginOfSafetyResults.PallSTR(i) > 0 Then
						Dim IncludeExternalRCforCompression As Boolean = True
						Dim IndexOfPointInRC As Integer = -1
						' The split check applies only to GeneralType 1 piles whose anchor has
						' external RC and a positive Lexternal. It also needs a stress point found
						' at Lexternal from the top. If no point is found, the plain ratio is
						' used.
						If PassedFoundation.GeneralType = 1 AndAlso (CountryLookup.HelicalAnchors(PassedFoundation.Index).HasExternalRC = True And PassedFoundation.Lexternal > 0) Then
							'Helical Piers
							IndexOfPointInRC = MarginOfSafetyResults.FindPointIndexFromTop(i, PassedFoundation.Lexternal)
							If IndexOfPointInRC >= 0 Then
								IncludeExternalRCforCompression = False
							End If
						End If
						If IncludeExternalRCforCompression = True Then
							MarginOfSafetyResults.StressCheckSTRcomp(i) = Max(MarginOfSafetyResults.Fx(i), 0) / MarginOfSafetyResults.PallSTR(i)
							GCRatioReports(i).Add_TwoParameterFractionExtended("Max Ratio", "β<sub>STR</sub>", "Required Axial Load", "F<sub>x</sub>", "", "", "", "", Math.Round(MarginOfSafetyResults.StressCheckSTRcomp(i), 2), "", Math.Round(System.Math.Max(MarginOfSafetyResults.Fx(i), 0), designSection.ProjectInfo.DecimalNumbers), 0, 0, Math.Round(MarginOfSafetyResults.PallSTR(i), designSection.ProjectInfo.DecimalNumbers))
						Else
							GCRatioReports(i).Add_SimpleText("F<sub>x</sub> less than compresisve capacity above the bottom of soil. Check axial capacities in detail report.")
							Dim MaxCompressiveStrength = Math.Max(MarginOfSafetyResults.Fx(i), 0)
							' The first stress point's Pcap is the denominator here. If it is
							' zero, PallSTR is used instead.
							Dim BottomOfSoilPcap As Double = MarginOfSafetyResults.StressPoints(i).PYpileRES(0).Pcap
							GCRatioReports(i).Add_SimpleEqual("", "P<sub>cap</sub>", Math.Round(MarginOfSafetyResults.StressPoints(i).PYpileRES(0).Pcap, designSection.ProjectInfo.DecimalNumbers), designSection.ProjectInfo.UnitsForceLengthComma & "<sup>")
							If BottomOfSoilPcap = 0 Then BottomOfSoilPcap = MarginOfSafetyResults.PallSTR(i)
							Dim MaxComp1 As Double = MaxCompressiveStrength / BottomOfSoilPcap
							GCRatioReports(i).Add_TwoParameterFractionExtended("Max Ratio", "β<sub>STR</sub>", "Required Axial Load", "", "", "", "P<sub>cap</sub>", "", Math.Round(MaxComp1, 2), "", Math.Round(System.Math.Max(MarginOfSafetyResults.Fx(i), 0), designSection.ProjectInfo.DecimalNumbers), 0, 0, Math.Round(BottomOfSoilPcap, designSection.ProjectInfo.DecimalNumbers))

							' The axial force at the found point, or at the point before it if
							' larger, is checked against PallSTR.
							Dim PaxialTopSoil As Double = MarginOfSafetyResults.StressPoints(i).PYpileRES(IndexOfPointInRC).Paxial
							If IndexOfPointInRC > 0 Then
								PaxialTopSoil = Max(PaxialTopSoil, MarginOfSafetyResults.StressPoints(i).PYpileRES(IndexOfPointInRC - 1).Paxial)
							End If
							GCRatioReports(i).Add_SimpleEqual("Required Axial Load", "P<sub>top-of-ground</sub>", Math.Round(PaxialTopSoil, designSection.ProjectInfo.DecimalNumbers), designSection.ProjectInfo.UnitsForceLengthComma & "<sup>")
							GCRatioReports(i).Add_SimpleEqual("", "P<sub>a</sub>", Math.Round(MarginOfSafetyResults.PallSTR(i), designSection.ProjectInfo.DecimalNumbers), designSection.ProjectInfo.UnitsForceLengthComma & "<sup>")
							Dim MaxComp2 As Double = PaxialTopSoil / MarginOfSafetyResults.PallSTR(i)
							GCRatioReports(i).Add_TwoParameterFractionExtended("Max Ratio", "β<sub>STR</sub>", "Required Axial Load", "", "", "", "P<sub>cap</sub>", "", Math.Round(MaxComp2, 2), "", Math.Round(System.Math.Max(PaxialTopSoil, 0), designSection.ProjectInfo.DecimalNumbers), 0, 0, Math.Round(MarginOfSafetyResults.PallSTR(i), designSection.ProjectInfo.DecimalNumbers))

							' The split ratio is the larger of the two. Example: Fx 100 over Pcap
							' 200 gives 0.5, and Paxial 90 over PallSTR 120 gives 0.75, so the
							' result is 0.75.
							MarginOfSafetyResults.StressCheckSTRcomp(i) = System.Math.Max(MaxComp1, MaxComp2)
							GCRatioReports(i).Add_TwoParameterMaxComma("Max Ratio", "β<sub>STR</sub>", "max", "(", "max", "", Math.Round(MarginOfSafetyResults.StressCheckSTRcomp(i), 2), ", 0)")
						End If
					Else
						MarginOfSafetyResults.StressCheckSTRcomp(i) = 99.9999
						GCRatioReports(i).Add_SimpleEqual("Max Ratio", "β<sub>STR</sub>", "N/A", "Positive")
					End If
					If MarginOfSafetyResults.PallSTRtension(i) > 0 Then
						' As with the geotechnical check, only the magnitude of negative tension
						' is divided by the tension allowable.
						MarginOfSafetyResults.StressCheckSTRtension(i) = System.Math.Abs(Min(MarginOfSafetyResults.FxTension(i), 0)) / MarginOfSafetyResults.PallSTRtension(i)
						GCRatioReports(i).Add_TwoParameterFractionExtended("Max Ratio", "β<sub>minSTR</sub>", "Required Axial Load", "F<sub>x,min</sub>", "", "", "", "", Math.Round(MarginOfSafetyResults.StressCheckSTRtension(i), 2), "", Math.Round(System.Math.Max(System.Math.Abs(MarginOfSafetyResults.FxTension(i)), 0), designSection.ProjectInfo.DecimalNumbers), 0, 0, Math.Round(MarginOfSafetyResults.PallSTRtension(i), designSection.ProjectInfo.DecimalNumbers))
					Else
						MarginOfSafetyResults.StressCheckSTRtension(i) = 99.9999
						GCRatioReports(i).Add_SimpleEqual("Max Ratio", "β<sub>minSTR</sub>", "N/A", "Positive")
					End If

					' For an earthquake group, the larger of the compression and tension ratios is
					' combined with the StressCheckSTR(i) already stored. A stage's structural
					' ratio can therefore only grow across the seismic pass.
					If IsEarthQuakeGroup = True Then
						Dim MaxSeismicuplift As Double = System.Math.Max(MarginOfSafetyResults.StressCheckSTRcomp(i), MarginOfSafetyResults.StressCheckSTRtension(i))
						GCRatioReports(i).Add_TwoParameterMaxComma("Max Ratio", "β<sub>minSTRseismic</sub>", "max", "β<sub>minSTR</sub>", "max", "β<sub>STR</sub>", Math.Round(MaxSeismicuplift, 2), ", 0)")
						Dim FinalSeismicRatio As Double = System.Math.Max(MarginOfSafetyResults.StressCheckSTR(i), MaxSeismicuplift)
						GCRatioReports(i).Add_TwoParameterMaxComma("Max Ratio", "β<sub>u,combined</sub>", "max", "(", "max", "", Math.Round(FinalSeismicRatio, 2), ", 0)")
						MarginOfSafetyResults.StressCheckSTR(i) = FinalSeismicRatio
					Else
						MarginOfSafetyResults.StressCheckSTR(i) = System.Math.Max(MarginOfSafetyResults.StressCheckSTRcomp(i), MarginOfSafetyResults.StressCheckSTRtension(i))
						GCRatioReports(i).Add_TwoParameterMaxComma("Max Ratio", "β<sub>u,combined</sub>", "max", "β<sub>minSTR</sub>", "max", "β<sub>STR</sub>", Math.Round(MarginOfSafetyResults.StressCheckSTR(i), 2), ", 0)")
					End If
					' The >= means a later stage with an equal ratio takes over iSTmaxSTR. The
					' same holds for the two geotechnical maxima below, while the tension and
					' overall maxima use > and keep the first stage.
					If MarginOfSafetyResults.StressCheckSTR(i) >= MarginOfSafetyResults.StressCheckMaxSTR Then
						MarginOfSafetyResults.iSTmaxSTR = i
						MarginOfSafetyResults.StressCheckMaxSTR = System.Math.Max(MarginOfSafetyResults.StressCheckMaxSTR, MarginOfSafetyResults.StressCheckSTR(i))
					End If

					MarginOfSafetyResults.StressCheck(i) = System.Math.Max(MarginOfSafetyResults.StressCheck(i), MarginOfSafetyResults.StressCheckSTR(i))
				End If
				'NO MOB Structural
				MarginOfSafetyResults.StressCheckGEO(i) = System.Math.Max(MarginOfSafetyResults.StressCheckGEOcomp(i), MarginOfSafetyResults.m(i))
				GCRatioReports(i).Add_TwoParameterMaxComma("Max Ratio", "β<sub>NOMOB</sub>", "max", "β<sub>minGC</sub>", "max", "β<sub>GC</sub>", Math.Round(MarginOfSafetyResults.StressCheckGEO(i), 2), ", 0)")

				If MarginOfSafetyResults.StressCheckGEO(i) >= MarginOfSafetyResults.StressCheckMaxGEO Then
					MarginOfSafetyResults.iSTmaxGEO = i
					MarginOfSafetyResults.StressCheckMaxGEO = System.Math.Max(MarginOfSafetyResults.StressCheckMaxGEO, MarginOfSafetyResults.StressCheckGEO(i))
				End If

				If MarginOfSafetyResults.StressCheckGEOcomp(i) >= MarginOfSafetyResults.StressCheckMaxGEOcomp Then
					MarginOfSafetyResults.iSTmaxGEOcomp = i
					MarginOfSafetyResults.StressCheckMaxGEOcomp = System.Math.Max(MarginOfSafetyResults.StressCheckGEOcomp(i), MarginOfSafetyResults.StressCheckMaxGEOcomp)
				End If
				If MarginOfSafetyResults.m(i) > MarginOfSafetyResults.StressCheckMaxGEOtension Then
					MarginOfSafetyResults.iSTmaxGEOtension = i
					MarginOfSafetyResults.StressCheckMaxGEOtension = MarginOfSafetyResults.m(i)
				End If
				' With mob axial on, only the geotechnical ratio decides StressCheck(i). Without
				' it, StressCheck(i) is replaced by the larger of the geotechnical and structural
				' ratios.
				If UseMobAxialForSTRcheckAxial = False Then
					MarginOfSafetyResults.StressCheck(i) = System.Math.Max(MarginOfSafetyResults.StressCheckGEO(i), MarginOfSafetyResults.StressCheckSTR(i))

					GCRatioReports(i).Add_TwoParameterMaxComma("Max Ratio", "β<sub>Max</sub>", "max", "β<sub>NOMOB</sub>", "max", "β<sub>u,combined</sub>", Math.Round(MarginOfSafetyResults.StressCheck(i), 2), ", 0)")
				Else
					MarginOfSafetyResults.StressCheck(i) = MarginOfSafetyResults.StressCheckGEO(i)
					GCRatioReports(i).Add_SimpleEqual("Max Ratio", "β<sub>Max</sub>", Math.Round(MarginOfSafetyResults.StressCheck(i), 2), "Positive")
				End If

				' StressCheckMax starts at 0, and the strict > means a stage with a ratio of
				' exactly 0 never sets iSTmaxCHK.
				If MarginOfSafetyResults.StressCheck(i) > MarginOfSafetyResults.StressCheckMax Then
					MarginOfSafetyResults.iSTmaxCHK = i
					MarginOfSafetyResults.StressCheckMax = System.Math.Max(MarginOfSafetyResults.StressCheckMax, MarginOfSafetyResults.StressCheck(i))
				End If
			Next

		End Sub

	End Class


End Module
