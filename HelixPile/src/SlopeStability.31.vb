Imports OpenTK.Graphics.OpenGL
Imports System.Data.OleDb
Imports DevExpress.XtraReports
Imports Triangle.Data
Imports System.Math
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports Microsoft.Office.Interop
Imports OpenTK

Partial Module SlopeStability
	''' <summary>
	''' Reads rows of space-separated numbers through ReadFileLineAndResetN until a row reading "]",
	''' adding one value per row to each of up to ten arrays. IUAL sets how many columns a row has,
	''' because the nested column reads stop at resource-coded counts. Each Read flag decides
	''' whether its column is stored or only skipped over. Returns the offset k3 held when the
	''' closing row was met.
	''' </summary>
	Public Function PAR_ToPARAM_upTo10_NEW(ByRef AxialPerimeters() As Double, ByRef LateralPerimeters() As Double, ByRef LateralPerimetersEx() As Double, ByRef LateralPerimetersEy() As Double,
					   ByRef LateralPerimetersNegEx() As Double, ByRef LateralPerimetersNegEy() As Double, ByRef AxialPerimetersEz() As Double, ByRef AxialPerimetersNegEz() As Double,
					   ByRef AxialPerimetersExEzRxRy() As Double, ByRef AxialPerimetersNegExNegEzRyRx() As Double,
					   ByVal ReadAxial As Boolean, ByVal ReadLateral As Boolean, ByVal ReadLateralEx As Boolean, ByVal ReadLateralEy As Boolean, ByVal ReadLateralNegEx As Boolean, ByVal ReadLateralNegEy As Boolean,
					   ByVal ReadAxialEz As Boolean, ByVal ReadAxialNegEz As Boolean, ByRef ReadAxialExEzRxRy As Boolean, ByRef ReadAxialNegExNegEzRyRx As Boolean, ByVal IUAL As Integer, ByRef LineN As Integer) As Integer


		Dim PAR_str_ As String = ""
		Dim PAR_list_ As String
		Dim k1 As Integer, k2 As Integer, k3 As Integer


		' Each array whose Read flag is set and whose IUAL threshold test passes is resized here
		' before any rows arrive. The same condition guards every ReDim inside the loop, so those
		' arrays grow in step with the row index k1.
		If ReadAxial = True And (IUAL < BinaryResources.GetInt(0)) = CBool(BinaryResources.GetInt(1)) Then
			ReDim Preserve AxialPerimeters(BinaryResources.GetInt(0) - 1)
		End If
		If ReadLateral = True And (IUAL < BinaryResources.GetInt(3)) = CBool(BinaryResources.GetInt(1)) Then
			ReDim Preserve LateralPerimeters(BinaryResources.GetInt(0) - 1)
		End If
		If ReadLateralEx = True And (IUAL < BinaryResources.GetInt(2)) = CBool(BinaryResources.GetInt(1)) Then
			ReDim Preserve LateralPerimetersEx(BinaryResources.GetInt(0) - 1)
		End If
		If ReadLateralEy = True And (IUAL < BinaryResources.GetInt(15)) = CBool(BinaryResources.GetInt(1)) Then
			ReDim Preserve LateralPerimetersEy(BinaryResources.GetInt(0) - 1)
		End If
		If ReadLateralNegEx = True And (IUAL < BinaryResources.GetInt(16)) = CBool(BinaryResources.GetInt(1)) Then
			ReDim Preserve LateralPerimetersNegEx(BinaryResources.GetInt(0) - 1)
		End If
		If ReadLateralNegEy = True And (IUAL < BinaryResources.GetInt(17)) = CBool(BinaryResources.GetInt(1)) Then
			ReDim Preserve LateralPerimetersNegEy(BinaryResources.GetInt(0) - 1)
		End If
		If ReadAxialEz = True And (IUAL < BinaryResources.GetInt(18)) = CBool(BinaryResources.GetInt(1)) Then
			ReDim Preserve AxialPerimetersEz(BinaryResources.GetInt(0) - 1)
		End If
		If ReadAxialNegEz = True And (IUAL < BinaryResources.GetInt(19)) = CBool(BinaryResources.GetInt(1)) Then
			ReDim Preserve AxialPerimetersNegEz(BinaryResources.GetInt(0) - 1)
		End If
		If ReadAxialExEzRxRy = True And (IUAL < BinaryResources.GetInt(20)) = CBool(BinaryResources.GetInt(1)) Then
			ReDim Preserve AxialPerimetersExEzRxRy(BinaryResources.GetInt(0) - 1)
		End If
		If ReadAxialNegExNegEzRyRx = True And (IUAL < BinaryResources.GetInt(21)) = CBool(BinaryResources.GetInt(1)) Then
			ReDim Preserve AxialPerimetersNegExNegEzRyRx(BinaryResources.GetInt(0) - 1)
		End If

		' k1 is the row index; it starts at -1 and is advanced by a resource step before each row
		' is stored.
		k1 = -1
		Do
			k3 = BinaryResources.GetInt(1)
			' Each pass reads one line into PAR_str_ with k3 first set to a resource start offset;
			' the row text runs from k3 to the next CRLF.
			UnitConversions.ReadFileLineAndResetN(PAR_str_, LineN, k3)

			k2 = PAR_str_.IndexOf(vbCrLf, k3)
			Dim st8 As String = PAR_str_.Substring(k3, k2 - k3)

			' Only a row that is exactly "]" ends the block; surrounding spaces would prevent the
			' match.
			If st8 = "]" Then
				Exit Do
			End If

			PAR_str_ = st8 & vbCrLf

			k1 = k1 + BinaryResources.GetInt(0)


			If ReadAxial = True And (IUAL < BinaryResources.GetInt(0)) = CBool(BinaryResources.GetInt(1)) Then
				ReDim Preserve AxialPerimeters(k1 + BinaryResources.GetInt(0) - 1)
			End If
			If ReadLateral = True And (IUAL < BinaryResources.GetInt(3)) = CBool(BinaryResources.GetInt(1)) Then
				ReDim Preserve LateralPerimeters(k1 + BinaryResources.GetInt(0) - 1)
			End If
			If ReadLateralEx = True And (IUAL < BinaryResources.GetInt(2)) = CBool(BinaryResources.GetInt(1)) Then
				ReDim Preserve LateralPerimetersEx(k1 + BinaryResources.GetInt(0) - 1)
			End If
			If ReadLateralEy = True And (IUAL < BinaryResources.GetInt(15)) = CBool(BinaryResources.GetInt(1)) Then
				ReDim Preserve LateralPerimetersEy(k1 + BinaryResources.GetInt(0) - 1)
			End If
			If ReadLateralNegEx = True And (IUAL < BinaryResources.GetInt(16)) = CBool(BinaryResources.GetInt(1)) Then
				ReDim Preserve LateralPerimetersNegEx(k1 + BinaryResources.GetInt(0) - 1)
			End If
			If ReadLateralNegEy = True And (IUAL < BinaryResources.GetInt(17)) = CBool(BinaryResources.GetInt(1)) Then
				ReDim Preserve LateralPerimetersNegEy(k1 + BinaryResources.GetInt(0) - 1)
			End If
			If ReadAxialEz = True And (IUAL < BinaryResources.GetInt(18)) = CBool(BinaryResources.GetInt(1)) Then
				ReDim Preserve AxialPerimetersEz(k1 + BinaryResources.GetInt(0) - 1)
			End If
			If ReadAxialNegEz = True And (IUAL < BinaryResources.GetInt(19)) = CBool(BinaryResources.GetInt(1)) Then
				ReDim Preserve AxialPerimetersNegEz(k1 + BinaryResources.GetInt(0) - 1)
			End If
			If ReadAxialExEzRxRy = True And (IUAL < BinaryResources.GetInt(20)) = CBool(BinaryResources.GetInt(1)) Then
				ReDim Preserve AxialPerimetersExEzRxRy(k1 + BinaryResources.GetInt(0) - 1)
			End If
			If ReadAxialNegExNegEzRyRx = True And (IUAL < BinaryResources.GetInt(21)) = CBool(BinaryResources.GetInt(1)) Then
				ReDim Preserve AxialPerimetersNegExNegEzRyRx(k1 + BinaryResources.GetInt(0) - 1)
			End If

			' Every column is read the same way: skip spaces, take the text up to the next space,
			' and convert it with CDbl. Each value read must therefore be followed by a space
			' before the line break, or Substring fails on the -1 returned by IndexOf.
			Do
				Dim st7 As String = PAR_str_.Substring(k3, BinaryResources.GetInt(0))

				If st7 <> Chr(32) Then
					Exit Do
				End If

				k3 = k3 + BinaryResources.GetInt(0)
			Loop


			k2 = PAR_str_.IndexOf(Chr(32), k3)
			Dim st6 As String = PAR_str_.Substring(k3, k2 - k3)
			' The first column is stored into AxialPerimeters on every row, whatever ReadAxial
			' says.
			AxialPerimeters(k1) = CDbl(st6)

			k3 = k2 + BinaryResources.GetInt(0)

			' The nesting sets the column count: each further column is read only while IUAL
			' differs from the resource code marking the previous column as the last.
			If IUAL <> BinaryResources.GetInt(0) Then
				Do
					Dim st As String = PAR_str_.Substring(k3, BinaryResources.GetInt(0))

					If st <> Chr(32) Then
						Exit Do
					End If

					k3 = k3 + BinaryResources.GetInt(0)
				Loop


				k2 = PAR_str_.IndexOf(Chr(32), k3)
				Dim str As String = PAR_str_.Substring(k3, k2 - k3)
				' When ReadLateral is off, the value is still consumed so the next column starts
				' at the right offset.
				If ReadLateral = True Then
					LateralPerimeters(k1) = CDbl(str)

					PAR_list_ &= str & vbCrLf
				End If

				k3 = k2 + BinaryResources.GetInt(0)

				If IUAL <> BinaryResources.GetInt(3) Then


					Do
						Dim st2 As String = PAR_str_.Substring(k3, BinaryResources.GetInt(0))

						If st2 <> Chr(32) Then
							Exit Do
						End If

						k3 = k3 + BinaryResources.GetInt(0)
					Loop


					k2 = PAR_str_.IndexOf(Chr(32), k3)
					Dim str2 As String = PAR_str_.Substring(k3, k2 - k3)
					If ReadLateralEx = True Then
						LateralPerimetersEx(k1) = CDbl(str2)
					End If

					k3 = k2 + BinaryResources.GetInt(0)

					If IUAL <> BinaryResources.GetInt(2) Then

						Do
							Dim st5 As String = PAR_str_.Substring(k3, BinaryResources.GetInt(0))

							If st5 <> Chr(32) Then
								Exit Do
							End If

							k3 = k3 + BinaryResources.GetInt(0)
						Loop


						k2 = PAR_str_.IndexOf(Chr(32), k3)
						Dim str5 As String = PAR_str_.Substring(k3, k2 - k3)
						If ReadLateralEy = True Then
							LateralPerimetersEy(k1) = CDbl(str5)
						End If

						k3 = k2 + BinaryResources.GetInt(0)

						If IUAL <> BinaryResources.GetInt(15) Then

							Do
								Dim st9 As String = PAR_str_.Substring(k3, BinaryResources.GetInt(0))

								If st9 <> Chr(32) Then
									Exit Do
								End If

								k3 = k3 + BinaryResources.GetInt(0)
							Loop


							k2 = PAR_str_.IndexOf(Chr(32), k3)
							Dim st10 As String = PAR_str_.Substring(k3, k2 - k3)
							If ReadLateralNegEx = True Then
								LateralPerimetersNegEx(k1) = CDbl(st10)
							End If

							k3 = k2 + BinaryResources.GetInt(0)

							If IUAL <> BinaryResources.GetInt(16) Then

								Do
									Dim st3 As String = PAR_str_.Substring(k3, BinaryResources.GetInt(0))

									If st3 <> Chr(32) Then
										Exit Do
									End If

									k3 = k3 + BinaryResources.GetInt(0)
								Loop

								k2 = PAR_str_.IndexOf(Chr(32), k3)
								Dim str3 As String = PAR_str_.Substring(k3, k2 - k3)
								If ReadLateralNegEy = True Then
									LateralPerimetersNegEy(k1) = CDbl(str3)
								End If

								k3 = k2 + BinaryResources.GetInt(0)

								If IUAL <> BinaryResources.GetInt(17) Then

									Do
										Dim st4 As String = PAR_str_.Substring(k3, BinaryResources.GetInt(0))

										If st4 <> Chr(32) Then
											Exit Do
										End If

										k3 = k3 + BinaryResources.GetInt(0)
									Loop


									k2 = PAR_str_.IndexOf(Chr(32), k3)
									Dim str4 As String = PAR_str_.Substring(k3, k2 - k3)
									If ReadAxialEz = True Then
										AxialPerimetersEz(k1) = CDbl(str4)
									End If

									k3 = k2 + BinaryResources.GetInt(0)

									If IUAL <> BinaryResources.GetInt(18) Then

										Do
											Dim st11 As String = PAR_str_.Substring(k3, BinaryResources.GetInt(0))

											If st11 <> Chr(32) Then
												Exit Do
											End If

											k3 = k3 + BinaryResources.GetInt(0)
										Loop


										k2 = PAR_str_.IndexOf(Chr(32), k3)
										Dim st12 As String = PAR_str_.Substring(k3, k2 - k3)
										If ReadAxialNegEz = True Then
											AxialPerimetersNegEz(k1) = CDbl(st12)
										End If

										k3 = k2 + BinaryResources.GetInt(0)

										' After the AxialNegEz column, the last two columns are
										' read without any further IUAL test.
										Do
											Dim st13 As String = PAR_str_.Substring(k3, BinaryResources.GetInt(0))

											If st13 <> Chr(32) Then
												Exit Do
											End If

											k3 = k3 + BinaryResources.GetInt(0)
										Loop


										k2 = PAR_str_.IndexOf(Chr(32), k3)
										Dim st14 As String = PAR_str_.Substring(k3, k2 - k3)
										If ReadAxialExEzRxRy = True Then
											AxialPerimetersExEzRxRy(k1) = CDbl(st14)
										End If

										k3 = k2 + BinaryResources.GetInt(0)

										Do
											Dim st15 As String = PAR_str_.Substring(k3, BinaryResources.GetInt(0))

											If st15 <> Chr(32) Then
												Exit Do
											End If

											k3 = k3 + BinaryResources.GetInt(0)
										Loop


										k2 = PAR_str_.IndexOf(Chr(32), k3)
										Dim st16 As String = PAR_str_.Substring(k3, k2 - k3)
										If ReadAxialNegExNegEzRyRx = True Then
											AxialPerimetersNegExNegEzRyRx(k1) = CDbl(st16)
										End If

										k3 = k2 + BinaryResources.GetInt(0)

									End If

								End If
							End If


						End If


					End If

				End If

			End If


			' Moves k3 past the row's CRLF; the next pass resets k3 before reading.
			k3 = PAR_str_.IndexOf(vbCrLf, k3) + BinaryResources.GetInt(3)
		Loop

		' k3 is the value set on the pass that met the closing row.
		Return k3

	End Function

	''' <summary>
	''' For soil column ij, recomputes n on the springs from ms to ms2. The value is eps1 times the
	''' stress entry minus a resource multiple of c·√eps1·o. WallCase -1 uses the active springs
	''' with AtRestV, and the resource-coded WallCase uses the passive springs with ResultsRa. Only
	''' the B spring is set at ms and only the A spring at ms2, with both set in between.
	''' </summary>
	Public Sub ResetKa(ByRef ij As Integer, ByRef h As WallAnalysis.WallSolver, ByRef ms As Integer, ByRef ms2 As Integer, ByRef eps1 As Double, ByRef WallCase As Integer, ByVal ExceptAtWt1Top As Boolean, ByRef o As Double)
		Dim s As Integer

		If WallCase = -1 Then

			s = ms
			' With eps1 0.25, AtRestV 100, c 10 and o 1, this gives 25 minus the resource multiple
			' times 5.
			h.ActiveSpringsB(s).n(ij) = eps1 * h.AtRestV(s, ij) - BinaryResources.GetDouble(11) * h.ActiveSpringsB(s).c(ij) * Math.Sqrt(eps1) * o

			For s = ms + BinaryResources.GetInt(0) To (ms2 - BinaryResources.GetInt(0))

				h.ActiveSpringsA(s).n(ij) = eps1 * h.AtRestV(s, ij) - BinaryResources.GetDouble(11) * h.ActiveSpringsA(s).c(ij) * Math.Sqrt(eps1) * o

				h.ActiveSpringsB(s).n(ij) = eps1 * h.AtRestV(s, ij) - BinaryResources.GetDouble(11) * h.ActiveSpringsB(s).c(ij) * Math.Sqrt(eps1) * o
			Next

			s = ms2
			h.ActiveSpringsA(s).n(ij) = eps1 * h.AtRestV(s, ij) - BinaryResources.GetDouble(11) * h.ActiveSpringsA(s).c(ij) * Math.Sqrt(eps1) * o
		End If

		If WallCase = BinaryResources.GetInt(0) Then

			s = ms
			h.PassiveSpringsB(s).n(ij) = eps1 * h.ResultsRa(s, ij) - BinaryResources.GetDouble(11) * h.PassiveSpringsB(s).c(ij) * Math.Sqrt(eps1) * o

			For s = ms + BinaryResources.GetInt(0) To ms2 - BinaryResources.GetInt(0)
				h.PassiveSpringsA(s).n(ij) = eps1 * h.ResultsRa(s, ij) - BinaryResources.GetDouble(11) * h.PassiveSpringsA(s).c(ij) * Math.Sqrt(eps1) * o

				h.PassiveSpringsB(s).n(ij) = eps1 * h.ResultsRa(s, ij) - BinaryResources.GetDouble(11) * h.PassiveSpringsB(s).c(ij) * Math.Sqrt(eps1) * o
			Next

			s = ms2
			h.PassiveSpringsA(s).n(ij) = eps1 * h.ResultsRa(s, ij) - BinaryResources.GetDouble(11) * h.PassiveSpringsA(s).c(ij) * Math.Sqrt(eps1)
		End If

		' With ExceptAtWt1Top, each value just computed is raised to at least a resource floor, so
		' a large c term cannot leave it below that floor.
		If ExceptAtWt1Top = True Then
			If WallCase = -1 Then

				s = ms
				h.ActiveSpringsB(s).n(ij) = Math.Max(h.ActiveSpringsB(s).n(ij), BinaryResources.GetDouble(8))

				For s = ms + BinaryResources.GetInt(0) To ms2 - BinaryResources.GetInt(0)

					h.ActiveSpringsA(s).n(ij) = Math.Max(h.ActiveSpringsA(s).n(ij), BinaryResources.GetDouble(8))

					h.ActiveSpringsB(s).n(ij) = Math.Max(h.ActiveSpringsB(s).n(ij), BinaryResources.GetDouble(8))
				Next

				s = ms2
				h.ActiveSpringsA(s).n(ij) = Math.Max(h.ActiveSpringsA(s).n(ij), BinaryResources.GetDouble(8))
			End If

			If WallCase = BinaryResources.GetInt(0) Then

				s = ms
				h.PassiveSpringsB(s).n(ij) = Math.Max(h.PassiveSpringsB(s).n(ij), BinaryResources.GetDouble(8))

				For s = ms + BinaryResources.GetInt(0) To ms2 - BinaryResources.GetInt(0)

					h.PassiveSpringsA(s).n(ij) = Math.Max(h.PassiveSpringsA(s).n(ij), BinaryResources.GetDouble(8))

					h.PassiveSpringsB(s).n(ij) = Math.Max(h.PassiveSpringsB(s).n(ij), BinaryResources.GetDouble(8))
				Next

				s = ms2
				h.PassiveSpringsA(s).n(ij) = Math.Max(h.PassiveSpringsA(s).n(ij), BinaryResources.GetDouble(8))
			End If
		End If

	End Sub

	''' <summary>
	''' Iteratively adjusts a Kp value until the soil force on one wall side approaches FxReal. Each
	''' pass rebuilds the resistances with Resist_Kp, measures the force with SoilForceOnWallSide,
	''' updates Kp and writes it back to the springs through ResetKp.
	''' </summary>
	Public Sub ReadjustKpToMatchFX(ByRef ij As Integer, ByRef h As WallAnalysis.WallSolver, ByRef WallCase As Integer, ByRef ms As Integer, ByRef ms2 As Integer, ByRef FxReal As Double, ByRef DeltaFxReal As Double, ByRef DeltaMeasureFxReal As Double, ByRef ui As Double, ByRef Kp As Double, ByRef vj As Double, ByRef DeltaTauPeakReal As Double, ByRef DeltaMeasureTauPeakReal As Double)
		Dim s As Integer
		Dim ei_ As Double
		Dim DeltaTauPeak_ As Double

		Dim DeltaKp As Double = BinaryResources.GetDouble(241)
		Dim KpIterations As Integer = BinaryResources.GetInt(45)

		Dim RankineKp As Double
		Dim RankineAtRest As Double

		Dim tc5 As Double = BinaryResources.GetDouble(9)

		' The reference spring s is ms2, held at or above a resource minimum; its e value seeds Kp
		' through Rankine_Kp and its c value seeds ui.
		s = System.Math.Max(ms2, BinaryResources.GetInt(1))

		Dim KpIteration As Integer = BinaryResources.GetInt(1)

		If WallCase = -1 Then
			RankineKp = EarthPressure.Rankine_Kp(h.ActiveSpringsA(s).e(ij), CBool(BinaryResources.GetInt(0)))

			ui = h.ActiveSpringsA(s).c(ij)
		Else
			RankineKp = EarthPressure.Rankine_Kp(h.PassiveSpringsA(s).e(ij), CBool(BinaryResources.GetInt(0)))

			ui = h.PassiveSpringsA(s).c(ij)
		End If

		' RankineAtRest keeps the starting c so that ui can be reset to tc5 times it on exit.
		RankineAtRest = ui

		If RankineKp = BinaryResources.GetDouble(9) Then
			DeltaFxReal = RankineKp
		End If

		Do
			KpIteration += BinaryResources.GetInt(0)


			SoilSpringSetup.Resist_Kp(ij, h, WallCase, ms, ms2)


			ei_ = SoilForceOnWallSide(h, ij, ms, ms2, CBool(BinaryResources.GetInt(1)), WallCase, CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8))

			DeltaTauPeak_ = FxReal - ei_

			' When Converged holds, DeltaFxReal receives the current Kp and the sub returns. After
			' KpIterations passes without convergence the loop simply ends.
			Dim Converged As Boolean = (Not (ei_ >= FxReal * (BinaryResources.GetDouble(9) - DeltaMeasureFxReal))) = CBool(BinaryResources.GetInt(1)) And (Not (ei_ <= FxReal * (BinaryResources.GetDouble(9) + DeltaMeasureFxReal))) = CBool(BinaryResources.GetInt(1))
			If Converged = True Then
				DeltaFxReal = RankineKp

				ui = tc5 * RankineAtRest

				Exit Sub
			End If

			If KpIteration > KpIterations Then Exit Do

			' If the force is positive and the shortfall is negative and larger in size than the
			' force, Kp steps down by DeltaKp. If the force is at or below the floor, Kp steps by
			' DeltaKp toward FxReal. Otherwise Kp is multiplied by a resource value plus
			' DeltaTauPeak_ / ei_, so ei_ 80 against FxReal 100 adds 0.25.
			If ei_ > BinaryResources.GetDouble(8) And DeltaTauPeak_ < BinaryResources.GetDouble(8) And Math.Abs(DeltaTauPeak_) > ei_ Then
				RankineKp += -DeltaKp

			ElseIf ei_ <= BinaryResources.GetDouble(8) Then
				If FxReal > ei_ Then
					RankineKp += DeltaKp
				Else
					RankineKp += -DeltaKp
				End If
			Else
				If ei_ > BinaryResources.GetDouble(8) Then
					RankineKp = RankineKp * (BinaryResources.GetDouble(9) + DeltaTauPeak_ / ei_)
				End If
			End If

			' Kp is kept at or above the resource floor before it is applied.
			RankineKp = System.Math.Max(RankineKp, BinaryResources.GetDouble(8))

			' tc5 is passed as ResetKp's multiplier for the c term.
			ResetKp(ij, h, ms, ms2, RankineKp, WallCase, tc5)

		Loop

	End Sub

	''' <summary>
	''' Counterpart of ResetKa that writes q instead of n and adds the c term. The value is eps1
	''' times the stress entry plus a resource multiple of c·√eps1·xc, over the same A/B spring
	''' layout from ms to ms2.
	''' </summary>
	Public Sub ResetKp(ByRef ij As Integer, ByRef h As WallAnalysis.WallSolver, ByRef ms As Integer, ByRef ms2 As Integer, ByRef eps1 As Double, ByRef WallCase As Integer, ByRef xc As Double)
		Dim s As Integer

		If WallCase = -1 Then

			s = ms
			h.ActiveSpringsB(s).q(ij) = eps1 * h.AtRestV(s, ij) + BinaryResources.GetDouble(11) * h.ActiveSpringsB(s).c(ij) * Math.Sqrt(eps1) * xc

			For s = ms + BinaryResources.GetInt(0) To ms2 - BinaryResources.GetInt(0)
				h.ActiveSpringsA(s).q(ij) = eps1 * h.AtRestV(s, ij) + BinaryResources.GetDouble(11) * h.ActiveSpringsA(s).c(ij) * Math.Sqrt(eps1) * xc

				h.ActiveSpringsB(s).q(ij) = eps1 * h.AtRestV(s, ij) + BinaryResources.GetDouble(11) * h.ActiveSpringsB(s).c(ij) * Math.Sqrt(eps1) * xc
			Next

			s = ms2
			h.ActiveSpringsA(s).q(ij) = eps1 * h.AtRestV(s, ij) + BinaryResources.GetDouble(11) * h.ActiveSpringsA(s).c(ij) * Math.Sqrt(eps1) * xc
		End If

		If WallCase = BinaryResources.GetInt(0) Then

			s = ms
			h.PassiveSpringsB(s).q(ij) = eps1 * h.ResultsRa(s, ij) + BinaryResources.GetDouble(11) * h.PassiveSpringsB(s).c(ij) * Math.Sqrt(eps1) * xc

			For s = ms + BinaryResources.GetInt(0) To ms2 - BinaryResources.GetInt(0)

				h.PassiveSpringsA(s).q(ij) = eps1 * h.ResultsRa(s, ij) + BinaryResources.GetDouble(11) * h.PassiveSpringsA(s).c(ij) * Math.Sqrt(eps1) * xc

				h.PassiveSpringsB(s).q(ij) = eps1 * h.ResultsRa(s, ij) + BinaryResources.GetDouble(11) * h.PassiveSpringsB(s).c(ij) * Math.Sqrt(eps1) * xc
			Next

			s = ms2
			h.PassiveSpringsA(s).q(ij) = eps1 * h.ResultsRa(s, ij) + BinaryResources.GetDouble(11) * h.PassiveSpringsA(s).c(ij) * Math.Sqrt(eps1)
		End If

	End Sub


End Module
