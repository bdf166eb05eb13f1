' Computes a seismic earth-pressure coefficient from acceleration ratios, soil unit weights and
' four angles. It can also write each intermediate value into the FractionBuilder that the caller
' supplies. The single shared method first brings the angles to one unit and forms an inertia
' ratio w11, whose formula depends on whether the soil is submerged and pervious. It then takes
' the arctangent of that ratio as w111. Comparing _B with _Phi minus w111 picks one of two closed
' forms for the coefficient w1111, and an optional last step scales it for a horizontal component.
Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver
        ''' <summary>
        ''' The ByRef flags and weights are only read, and IsSolved is the only argument the method
        ''' writes. _Solution_Steps is used without a Nothing check, so it must be set whenever
        ''' ShowSteps is True.
        ''' </summary>
        Public Shared Function Mononobe_Kae_KramerEquation(ByRef _khmax As Double, ByRef _kv As Double,
                                                          ByRef IsPervious As Boolean,
                                                          ByRef IsSubmerged As Boolean,
                                                          ByRef _GamaSat As Double,
                                                          ByRef _GamaDry As Double,
                                                          ByRef _GamaW As Double,
                                                          ByVal _WallAngle As Double,
                                                          ByVal _Phi As Double,
                                                          ByVal _Delta As Double,
                                                          ByVal _B As Double, ByVal IsRadians As Boolean,
                                                          ByRef IsHorizontal As Boolean,
                                                          ByRef IsSolved As Boolean,
                                                          ByRef ShowSteps As Boolean,
                                                          ByRef _Solution_Steps As FormulaFormatting.FractionBuilder) As Double


            ' w11 holds the ratio, w111 its arctangent and w1111 the returned coefficient. _Alpha
            ' keeps the wall angle as given, while _Thita is shifted below.
            Dim _Thita, _Alpha, w11, w111, w1111 As Double
            _Alpha = _WallAngle
            _Thita = _WallAngle
            ' When IsRadians is False, all five angles are multiplied by the same stored factor
            ' GetDouble(242). _Phi, _Delta and _B are ByVal, so the caller's values stay
            ' unchanged.
            If Not IsRadians Then
                _Thita = _Thita * BinaryResources.GetDouble(242)
                _Phi = _Phi * BinaryResources.GetDouble(242)
                _Delta = _Delta * BinaryResources.GetDouble(242)
                _B = _B * BinaryResources.GetDouble(242)
                _Alpha = _Alpha * BinaryResources.GetDouble(242)
            End If
            ' The subtraction from GetDouble(12) runs after the conversion, so it acts on the
            ' converted wall angle. The square-root branch and the horizontal step use this
            ' shifted _Thita, while the sine branch uses the unshifted _Alpha.
            _Thita = BinaryResources.GetDouble(12) - _Thita
            ' Shown angles are scaled back by GetDouble(90)/GetDouble(10) and rounded to two
            ' places. This touches only the text, not the values used later.
            If ShowSteps Then
                _Solution_Steps.Add_SimpleText(TextDecoder.Decode("", 59956))
                _Solution_Steps.Add_SimpleEqual(GeometryHelpers.ConfigTextThirteen, "", CStr(Math.Round(_Thita * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 2)), TextDecoder.Decode("", 57496))
                _Solution_Steps.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, "", CStr(Math.Round(_Phi * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 2)), TextDecoder.Decode("", 61023))
                _Solution_Steps.Add_SimpleEqual(GeometryHelpers.ConfigTextTen, "", CStr(Math.Round(_Delta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 2)), TextDecoder.Decode("", 61023))
                _Solution_Steps.Add_SimpleEqual(GeometryHelpers.CaptionText, "", CStr(Math.Round(_B * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 2)), TextDecoder.Decode("", 58553))

            End If
            ' Everything from the ratio to the final scaling sits in one Try, so an exception from
            ' any step, including the step-builder calls, lands in the Catch.
            Try
                If Not IsSubmerged Then

                    ' For soil that is not submerged, w11 is _khmax divided by GetDouble(9) minus
                    ' _kv. Double division does not throw, so if _kv equals GetDouble(9) the
                    ' result is Infinity or NaN instead of reaching the Catch.
                    w11 = _khmax / (BinaryResources.GetDouble(9) - _kv)
                    If ShowSteps Then


                        ' Math.Round defaults to rounding midpoints to even, and only the
                        ' displayed text is rounded; w11 keeps full precision.
                        _Solution_Steps.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 60806) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 60830), "", TextDecoder.Decode("", 60261), TextDecoder.Decode("", 63302), "", TextDecoder.Decode("", 58076), TextDecoder.Decode("", 60864), "", CStr(Math.Round(w11, 3)), TextDecoder.Decode("", 58357))

                    End If

                Else
                    ' Slot 0 holds the weight-ratio fraction and slot 1 the acceleration fraction,
                    ' and Add_GenericEquations renders the two together.
                    Dim _Solution(1) As String
                    If Not IsPervious Then

                        ' Impervious submerged soil scales the ratio by _GamaSat/(_GamaSat -
                        ' _GamaW). For example, _GamaSat 20 and _GamaW 10 give 20/10 = 2, doubling
                        ' w11; equal weights divide by zero.
                        w11 = _GamaSat / (_GamaSat - _GamaW) * (_khmax / (BinaryResources.GetDouble(9) - _kv))
                        If ShowSteps Then
                            _Solution(0) = _Solution_Steps.Return_FractionOneByTwo("", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61415), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61415), "", TextDecoder.Decode("", 62214) & GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61858), "")
                            _Solution(1) = _Solution_Steps.Return_TwoParameterFraction("", TextDecoder.Decode("", 60261), TextDecoder.Decode("", 63302), TextDecoder.Decode("", 58076), TextDecoder.Decode("", 60864))
                            _Solution_Steps.Add_GenericEquations(TextDecoder.Decode("", 60806) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 60830),
                                                                  "", _Solution,
                                                                  CStr(Math.Round(w11, 3)), TextDecoder.Decode("", 60550))
                        End If

                    Else

                        ' Pervious submerged soil puts _GamaDry in the numerator instead. With
                        ' _GamaDry 17, _GamaSat 20 and _GamaW 10, the factor is 17/10 = 1.7.
                        w11 = _GamaDry / (_GamaSat - _GamaW) * (_khmax / (BinaryResources.GetDouble(9) - _kv))


                        If ShowSteps Then
                            _Solution(0) = _Solution_Steps.Return_FractionOneByTwo("", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 60346), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61415), "", TextDecoder.Decode("", 62214) & GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61858), "")
                            _Solution(1) = _Solution_Steps.Return_TwoParameterFraction("", TextDecoder.Decode("", 60261), TextDecoder.Decode("", 63302), TextDecoder.Decode("", 58076), TextDecoder.Decode("", 60864))
                            _Solution_Steps.Add_GenericEquations(TextDecoder.Decode("", 60806) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 60830),
                                                                  "", _Solution,
                                                                  CStr(Math.Round(w11, 3)), TextDecoder.Decode("", 57834))

                        End If


                    End If

                End If

                ' Math.Atan returns radians between minus and plus half pi, and the result is
                ' combined directly with the converted angles below.
                w111 = Math.Atan(w11)
                If ShowSteps Then
                    _Solution_Steps.Add_SimpleEqual(GeometryHelpers.ConfigTextThree, "", CStr(Math.Round(w111 * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 3)), TextDecoder.Decode("", 60156))

                End If

                ' For example, _Phi 0.6, w111 0.2 and _B 0.5 give 0.5 > 0.4, so the sine form
                ' runs. With _B 0.3 the square-root form runs instead.
                If _B > (_Phi - w111) Then
                    ' The sine form uses _Alpha with GetDouble(11) as the exponent and has no _B
                    ' term, so _B only decides which branch runs.
                    w1111 = ((Math.Sin(_Alpha + _Phi - w111)) ^ BinaryResources.GetDouble(11)) / (Math.Cos(w111) * ((Math.Sin(_Alpha)) ^ BinaryResources.GetDouble(
                     11)) * (Math.Sin(_Alpha - w111 - _Delta)))
                    If ShowSteps Then
                        _Solution_Steps.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 63059), TextDecoder.Decode("", 61110),
                                                       TextDecoder.Decode("", 60374) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 62453) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62214) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 60830), "", TextDecoder.Decode("", 61309),
                                                       TextDecoder.Decode("", 60088) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 62186) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 59912) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 62214) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 62186) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 58331), "", TextDecoder.Decode("", 61309),
                                                       CStr(Math.Round(w1111, 3)),
                                                       TextDecoder.Decode("", 62764) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 59315) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62214) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 60830))

                    End If
                    ' IsSolved is also set after the horizontal step, and an exception raised
                    ' later still resets it to False in the Catch.
                    IsSolved = True

                Else
                    ' This branch runs only when _B is at most _Phi minus w111, so the angle
                    ' passed to Math.Sin(_Phi - w111 - _B) is not negative. A negative radicand
                    ' would make Math.Sqrt return NaN rather than throw.
                    w1111 = ((Math.Cos(_Phi - w111 - _Thita)) ^ BinaryResources.GetDouble(11)) /
                            (Math.Cos(w111) * ((Math.Cos(_Thita)) ^ BinaryResources.GetDouble(11)) *
                       Math.Cos(w111 + _Thita + _Delta) *
                    ((BinaryResources.GetDouble(9) + Math.Sqrt((Math.Sin(_Phi + _Delta) * Math.Sin(_Phi - w111 - _B)) / (Math.Cos(_Delta + w111 + _Thita) * Math.Cos(_B - _Thita)))) ^ BinaryResources.GetDouble(11)))
                    If ShowSteps Then
                        ' w1 recomputes the radicand only for display. Any change to the formula
                        ' above needs the same change here.
                        Dim w1 As Double = (Math.Sin(_Phi + _Delta) * Math.Sin(_Phi - w111 - _B) / (Math.Cos(_Delta + w111 + _Thita) * Math.Cos(_B - _Thita)))

                        _Solution_Steps.Add_TwoParameterFraction(TextDecoder.Decode("", 63106), TextDecoder.Decode("", 61169),
                                                                TextDecoder.Decode("", 60374) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59883) & GeometryHelpers.ConfigTextTen &
                                                                TextDecoder.Decode("", 62186) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62214) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 62214) & GeometryHelpers.CaptionText &
                                                                TextDecoder.Decode("", 60830), "",
                                                                TextDecoder.Decode("", 60088) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59883) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 59883) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 61883) & GeometryHelpers.CaptionText &
                                                                TextDecoder.Decode("", 62214) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 60830), "", CStr(Math.Round(w1, 3)), TextDecoder.Decode("", 62539))
                        ' Add_FractionGeneric takes four upper and four lower arrays. Only upper2,
                        ' upper4 and some slots of lower2 to lower4 are filled, and all other
                        ' entries stay Nothing.
                        Dim upper1(0) As String
                        Dim upper2(0) As String
                        Dim upper3(0) As String
                        Dim upper4(0) As String
                        Dim lower1(2) As String
                        Dim lower2(2) As String
                        Dim lower3(2) As String
                        Dim lower4(2) As String
                        upper2(0) = TextDecoder.Decode("", 63303) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62214) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 62214) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 59002)
                        upper4(0) = TextDecoder.Decode("", 61309)
                        lower2(0) = TextDecoder.Decode("", 60088) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 61883) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 59883) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 59883) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 63116) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 59002)
                        lower4(0) = TextDecoder.Decode("", 61309)
                        lower2(1) = TextDecoder.Decode("", 57624)
                        lower3(1) = TextDecoder.Decode("", 61169)
                        lower4(1) = TextDecoder.Decode("", 57520)
                        lower2(2) = TextDecoder.Decode("", 60830)
                        lower4(2) = TextDecoder.Decode("", 61309)
                        _Solution_Steps.Add_FractionGeneric(TextDecoder.Decode("", 63059), TextDecoder.Decode("", 61110),
                                    upper1, upper2, upper3, upper4,
                                    lower1, lower2, lower3, lower4,
                                    CStr(Math.Round(w1111, 3)), TextDecoder.Decode("", 62539))

                    End If


                End If

                ' The horizontal step multiplies by Math.Cos(_Thita + _Delta) using the shifted
                ' _Thita, even when the sine branch produced w1111.
                If IsHorizontal Then
                    w1111 = w1111 * Math.Cos(_Thita + _Delta)
                    If ShowSteps Then


                        _Solution_Steps.Add_TwoParameterMultiply(TextDecoder.Decode("", 63059), TextDecoder.Decode("", 59631), TextDecoder.Decode("", 63059), TextDecoder.Decode("", 61110),
                                                          TextDecoder.Decode("", 60088) & GeometryHelpers.ConfigTextThirteen &
                                                          TextDecoder.Decode("", 59883) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 60830), "", CStr(Math.Round(w1111, 3)), TextDecoder.Decode("", 62539))

                    End If

                End If
                IsSolved = True

            Catch ex As Exception
                ' On any exception the method returns GetDouble(9) with IsSolved False, so callers
                ' must check IsSolved before using the value.
                w1111 = BinaryResources.GetDouble(9)
                IsSolved = False

                ' The failure line is added only when steps are shown, and steps already added
                ' stay in the builder.
                If ShowSteps Then
                    _Solution_Steps.Add_SimpleEqual(TextDecoder.Decode("", 59844), TextDecoder.Decode("", 61110), TextDecoder.Decode("", 59301), TextDecoder.Decode("", 63118))
                End If
            End Try


            ' The returned value is unrounded and comes from whichever branch ran, scaled if
            ' IsHorizontal was set.
            Return w1111
        End Function
    End Class
End Module
