''' <summary>
''' Estimates a strength value from a DCP N10 blow count, through either Returnfs or ReturnQult.
''' Each picks low, average and high coefficients by soil type (sand or any other type) and clamps
''' the percentage to 10–90. ReturnValBetweenLowAveHigh then interpolates a coefficient from that
''' percentage. ReturnVal multiplies the coefficient by the square root of N10 and converts the
''' result from English units to the project's unit system.
''' </summary>
Module MOD_DCP_TRM_MethodN10
    Public Class DCP_TRM_DuctileN10


        Public Function Returnfs(ByRef SOIL_TYPE As Integer, ByRef N10 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PercentP As Double, ByRef Depth As Double, ByRef svo As Double) As Double

            If SOIL_TYPE = SoilType.Sand Then  'within the Sand range

                Dim H1 As Double = 37
                Dim ave As Double = 29
                Dim L1 As Double = 18
                ' Clamping keeps the interpolation inside L1..H1; for example, 50 percent yields
                ' exactly ave (29).
                Dim PercP As Double = Math.Max(PercentP, 10)
                PercP = Math.Min(PercP, 90)
                Dim sndCfact As Double = ReturnValBetweenLowAveHigh(L1, ave, H1, PercP)
                Return ReturnVal(N10, MyI, sndCfact, SOIL_TYPE)

            Else

                ' Any soil type other than sand uses this larger coefficient set.
                Dim H1 As Double = 82
                Dim ave As Double = 60
                Dim L1 As Double = 38
                Dim PercP As Double = Math.Max(PercentP, 10)
                PercP = Math.Min(PercP, 90)
                Dim sndCfact As Double = ReturnValBetweenLowAveHigh(L1, ave, H1, PercP)
                Return ReturnVal(N10, MyI, sndCfact, SOIL_TYPE)

            End If


        End Function

        Public Function ReturnVal(ByRef N10 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef cFactor As Double, ByRef SOIL_TYPE As Integer) As Double

            Dim NFact As Double = N10
            ' The cap is applied before the minimum check, so any N10 above 17 scores the same as
            ' 17.
            NFact = Math.Min(NFact, 17)

            If NFact < 3 Then Return 0  'minimum value for N10


            ' For example, a cFactor of 29 and N10 of 9 give 29 × 3 = 87 ksf.
            Dim res As Double = cFactor * Math.Sqrt(NFact)  'ksf units


            If MyI.UnitSystem <> eUnitSystem.English Then
                ' The factor is requested only for non-English systems, so English results stay in
                ' ksf.
                Dim unitConversionFact As Double = ModMain.DetermineUnitConvertorStress(eUnitSystem.English, MyI.UnitSystem) ' from English to Metric/SI

                res = res * unitConversionFact

            End If

            Return res

        End Function

        Public Function ReturnValBetweenLowAveHigh(ByRef Qlow As Double, ByRef Qave As Double, ByRef Qhigh As Double, ByVal PercFromLow As Double) As Double

            ' This is piecewise linear: 10 maps to Qlow, 50 to Qave and 90 to Qhigh. For example,
            ' 70 gives 29 + (37 − 29) × 20 / 40 = 33.
            Dim PercP As Double = PercFromLow - 10

            If PercP <= 40 Then
                Return Qlow + (Qave - Qlow) * PercP / 40
            Else
                Return Qave + (Qhigh - Qave) * (PercP - 40) / 40
            End If



        End Function


        Public Function ReturnQult(ByRef SOIL_TYPE As Integer, ByRef N10 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PercentP As Double, ByRef Depth As Double, ByRef svo As Double) As Double

            If SOIL_TYPE = SoilType.Sand Then  'within the Sand range

                ' This follows the same path as Returnfs, only with larger coefficients.
                Dim H1 As Double = 1029
                Dim ave As Double = 750
                Dim L1 As Double = 471

                Dim PercP As Double = Math.Max(PercentP, 10)
                PercP = Math.Min(PercP, 90)

                Dim sndCfact As Double = ReturnValBetweenLowAveHigh(L1, ave, H1, PercP)

                Return ReturnVal(N10, MyI, sndCfact, SOIL_TYPE)

            Else

                Dim H1 As Double = 1955
                Dim ave As Double = 1425
                Dim L1 As Double = 895

                Dim PercP As Double = Math.Max(PercentP, 10)
                PercP = Math.Min(PercP, 90)

                Dim sndCfact As Double = ReturnValBetweenLowAveHigh(L1, ave, H1, PercP)

                Return ReturnVal(N10, MyI, sndCfact, SOIL_TYPE)

            End If


        End Function

    End Class

End Module
