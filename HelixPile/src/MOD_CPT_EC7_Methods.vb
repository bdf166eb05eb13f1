''' <summary>
''' Computes CPT-based unit base resistance and unit shaft friction from cone resistance values.
''' Return_qUlt averages the first two cone means, adds the third and scales the sum by a halved
''' alpha factor, a shape factor from the friction angle and length ratio, and a beta coefficient
''' read from a grid table by BcoeffCalculation, then caps the result. Return_Sidefs multiplies one
''' cone resistance by a factor chosen by soil code, taken either from the clay/silt function or
''' from the sand/gravel function. Fixed limits are stated for unit system 2 and rescaled for any
''' other system before they are used.
''' </summary>
Module MOD_CPT_EC7_Methods

    Public Class CPT_EC7_Method

        Public Function Return_qUlt(ByRef PILEINSTALL As Integer, ByRef SOIL_TYPE As Integer, ByRef qCImean As Double, ByRef qCIImean As Double, ByRef qCIIImean As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyFRrad As Double, ByRef ratLbyD As Double, ByRef Hbase As Double, ByRef DpileTOP As Double, ByRef DpileBase As Double) As Double

            ' Clamps the length ratio at 0.5 so the sine term divided by it stays bounded; e.g.
            ' ratLbyD 0.2 is treated as 0.5.
            Dim RatioLD As Double = Math.Max(0.5, ratLbyD)
            ' The shape factor is 1 at ratio 1, above 1 for smaller ratios and falls toward
            ' 1/(1+sin) as the ratio grows; e.g. MyFRrad 0.5236 (sin 0.5) with ratio 2 gives
            ' (1+0.25)/1.5 = 0.833, while ratio 0.5 gives 2/1.5 = 1.333.
            Dim SHAPE_FACTOR As Double = (1.0 + Math.Sin(MyFRrad) / RatioLD) / (1.0 + Math.Sin(MyFRrad))

            ' Cap on the returned resistance, stated in unit system 2. When another system is
            ' active, the next statement scales it by the SectionModulus ratio of UnitConvert
            ' entries 1 and UnitSystem-1.
            Dim QTIP_MAX As Double = 15000.0

            '   convert units if required
            If MyI.UnitSystem <> 2 Then QTIP_MAX *= UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus

            ' BETA stays 1 unless Hbase is positive. In that case the squared base-to-top diameter
            ' ratio is the table's x argument and the length ratio times top over base diameter is
            ' its y argument, both narrowed to Single, and the Object result is converted back
            ' with CDbl.
            Dim BETA As Double = 1.0
            If Hbase > 0.0 Then BETA = CDbl(BcoeffCalculation(CSng((DpileBase / DpileTOP) ^ 2), CSng(ratLbyD * DpileTOP / DpileBase)))

            ' The alpha factor comes back already halved, so it is 0.3 by default.
            Dim ALPHA_P As Double = Return_factor_alphaP_Sands_GravellySands_Clays(SOIL_TYPE, PILEINSTALL)

            ' Example: means of 10000, 8000 and 6000 give 9000 + 6000 = 15000. With alpha 0.3 and
            ' BETA and shape both 1, this yields 0.5 × 0.3 × 15000 = 2250, which is below the
            ' 15000 cap in unit system 2.
            Return Math.Min(0.5 * ALPHA_P * BETA * SHAPE_FACTOR * ((qCImean + qCIImean) / 2.0 + qCIIImean), QTIP_MAX)

        End Function

        ''' <summary>
        ''' Picks the tip factor by PILETYPE: 0.8 for codes 5 and 6, 1.0 for code 2 and 0.6
        ''' otherwise. Each value is halved before it is returned.
        ''' </summary>
        Public Function Return_factor_alphaP_Sands_GravellySands_Clays(ByRef SOIL_TYPE As Integer, ByRef PILETYPE As Integer) As Double

            Dim ALPHA_P As Double = 0.6

            Select Case PILETYPE
                Case 5
                    ALPHA_P = 0.8
                Case 6
                    ALPHA_P = 0.8
                Case 2
                    ALPHA_P = 1.0
            End Select

            ALPHA_P *= 0.5

            Return ALPHA_P
        End Function

        ''' <summary>
        ''' Returns unit shaft friction as factor × qC. Soil codes 1 and 2 use the cone-dependent
        ''' clay/silt factor and codes 0 and 3 the install-dependent sand factor. Any other soil
        ''' code leaves ALPHA_S at 0, so the friction is 0.
        ''' </summary>
        Public Function Return_Sidefs(ByRef SOIL_TYPE As Integer, ByRef PILETYPE As Integer, ByRef qC As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            Dim ALPHA_S As Double

            Select Case SOIL_TYPE
                Case 1, 2
                    ALPHA_S = return_factor_alphaS_ClaySilt(SOIL_TYPE, qC, MyI)
                Case 0, 3
                    ALPHA_S = Return_factor_alphaS_Sands_GravellySands(SOIL_TYPE, PILETYPE)
            End Select

            Return ALPHA_S * qC
        End Function

        ''' <summary>
        ''' The factor is set by install code (0.006 for 5, 0.0072 for 6, 0.01 for 2, else 0.005)
        ''' and halved for soil code 3; e.g. code 6 in soil 3 gives 0.0036, so qC 5000 yields 18.
        ''' </summary>
        Public Function Return_factor_alphaS_Sands_GravellySands(ByRef SOIL_TYPE As Integer, ByRef PILETYPE As Integer) As Double

            Dim ALPHA_S As Double = 0.005

            Select Case PILETYPE
                Case 5
                    ALPHA_S = 0.006
                Case 6
                    ALPHA_S = 0.0072
                Case 2
                    ALPHA_S = 0.01
            End Select

            If SOIL_TYPE = 3 Then ALPHA_S *= 0.5

            Return ALPHA_S
        End Function

        ''' <summary>
        ''' Soil code 1 switches between 0.02 and 0.03 at QC_LIMIT, and every other soil code keeps
        ''' 0.025. QC_LIMIT is stated in unit system 2 and rescaled on the following statement for
        ''' other systems.
        ''' </summary>
        Public Function return_factor_alphaS_ClaySilt(SOIL_TYPE As Integer, qC As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            Dim ALPHA_S As Double = 0.025
            Dim QC_LIMIT As Double = 3000.0

            '   convert units if required
            If MyI.UnitSystem <> 2 Then QC_LIMIT *= UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus

            If SOIL_TYPE = 1 Then
                ' The comparison is strict, so qC exactly at the limit takes the lower factor
                ' 0.02.
                If qC > QC_LIMIT Then
                    ALPHA_S = 0.03
                Else
                    ALPHA_S = 0.02
                End If
            End If

            Return ALPHA_S
        End Function

        ''' <summary>
        ''' Reads the beta coefficient from a 21 × 21 grid by snapping each argument to its nearest
        ''' grid value, with no interpolation. The arguments are clamped first, x to 1–3 and y to
        ''' 0–2, so values outside the table take its edge entries.
        ''' </summary>
        Public Function BcoeffCalculation(xo As Single, yo As Single) As Object

            xo = Math.Max(Math.Min(3.0F, xo), 1.0F)
            yo = Math.Max(Math.Min(2.0F, yo), 0.0F)

            Dim XVALS() As Double = {1.0, 1.1, 1.2, 1.3, 1.4, 1.5, 1.6, 1.7, 1.8, 1.9, 2.0, 2.1, 2.2, 2.3, 2.4, 2.5, 2.6, 2.7, 2.8, 2.9, 3.0}
            Dim YVALS() As Double = {0.0, 0.1, 0.2, 0.3, 0.4, 0.5, 0.6, 0.7, 0.8, 0.9, 1.0, 1.1, 1.2, 1.3, 1.4, 1.5, 1.6, 1.7, 1.8, 1.9, 2.0}

            ' Rows run along YVALS and columns along XVALS; the first column and the last row are
            ' all 1.
            Dim BTABLE(,) As Double = {
                {1.0, 0.893, 0.868, 0.843, 0.817, 0.792, 0.767, 0.741, 0.716, 0.69, 0.662, 0.634, 0.606, 0.6, 0.6, 0.6, 0.6, 0.6, 0.6, 0.6, 0.6},
                {1.0, 0.9, 0.876, 0.853, 0.83, 0.808, 0.786, 0.759, 0.731, 0.715, 0.698, 0.676, 0.655, 0.645, 0.645, 0.644, 0.634, 0.621, 0.606, 0.6, 0.6},
                {1.0, 0.913, 0.883, 0.859, 0.836, 0.818, 0.8, 0.773, 0.752, 0.735, 0.717, 0.709, 0.702, 0.69, 0.682, 0.672, 0.662, 0.648, 0.633, 0.618, 0.6},
                {1.0, 0.925, 0.889, 0.865, 0.845, 0.827, 0.809, 0.789, 0.771, 0.753, 0.735, 0.727, 0.72, 0.713, 0.706, 0.7, 0.69, 0.675, 0.65, 0.625, 0.6},
                {1.0, 0.938, 0.895, 0.873, 0.855, 0.837, 0.82, 0.805, 0.789, 0.772, 0.754, 0.745, 0.738, 0.731, 0.725, 0.718, 0.711, 0.709, 0.706, 0.704, 0.702},
                {1.0, 0.951, 0.902, 0.883, 0.866, 0.848, 0.831, 0.817, 0.805, 0.79, 0.772, 0.763, 0.756, 0.75, 0.742, 0.734, 0.728, 0.725, 0.723, 0.721, 0.717},
                {1.0, 0.951, 0.913, 0.894, 0.877, 0.86, 0.842, 0.83, 0.817, 0.805, 0.79, 0.781, 0.774, 0.766, 0.758, 0.75, 0.745, 0.742, 0.74, 0.737, 0.733},
                {1.0, 0.951, 0.925, 0.906, 0.888, 0.871, 0.854, 0.842, 0.83, 0.818, 0.806, 0.798, 0.79, 0.782, 0.774, 0.766, 0.761, 0.759, 0.756, 0.752, 0.749},
                {1.0, 0.956, 0.937, 0.918, 0.899, 0.882, 0.866, 0.854, 0.842, 0.831, 0.821, 0.813, 0.806, 0.798, 0.79, 0.782, 0.778, 0.775, 0.771, 0.768, 0.764},
                {1.0, 0.969, 0.95, 0.931, 0.912, 0.893, 0.879, 0.867, 0.857, 0.847, 0.837, 0.829, 0.821, 0.813, 0.806, 0.798, 0.794, 0.791, 0.787, 0.783, 0.78},
                {1.0, 0.981, 0.962, 0.943, 0.924, 0.905, 0.893, 0.883, 0.872, 0.862, 0.852, 0.844, 0.837, 0.829, 0.821, 0.815, 0.811, 0.807, 0.803, 0.799, 0.795},
                {1.0, 0.981, 0.962, 0.943, 0.924, 0.912, 0.905, 0.898, 0.888, 0.878, 0.868, 0.86, 0.852, 0.845, 0.838, 0.832, 0.828, 0.824, 0.82, 0.816, 0.813},
                {1.0, 0.981, 0.962, 0.943, 0.932, 0.922, 0.915, 0.909, 0.902, 0.893, 0.883, 0.875, 0.868, 0.862, 0.856, 0.85, 0.845, 0.841, 0.838, 0.834, 0.831},
                {1.0, 0.981, 0.962, 0.951, 0.942, 0.932, 0.925, 0.918, 0.912, 0.906, 0.899, 0.892, 0.886, 0.879, 0.873, 0.867, 0.863, 0.859, 0.856, 0.852, 0.849},
                {1.0, 0.981, 0.971, 0.961, 0.951, 0.942, 0.935, 0.928, 0.922, 0.916, 0.912, 0.908, 0.902, 0.897, 0.89, 0.884, 0.88, 0.877, 0.874, 0.871, 0.868},
                {1.0, 0.99, 0.981, 0.971, 0.961, 0.951, 0.944, 0.938, 0.932, 0.927, 0.927, 0.922, 0.917, 0.912, 0.907, 0.901, 0.898, 0.895, 0.892, 0.889, 0.886},
                {1.0, 1.0, 0.99, 0.981, 0.971, 0.961, 0.954, 0.948, 0.942, 0.942, 0.942, 0.937, 0.932, 0.926, 0.921, 0.921, 0.918, 0.914, 0.911, 0.908, 0.905},
                {1.0, 1.0, 1.0, 0.99, 0.981, 0.971, 0.964, 0.958, 0.956, 0.956, 0.956, 0.951, 0.946, 0.941, 0.941, 0.941, 0.937, 0.934, 0.931, 0.929, 0.929},
                {1.0, 1.0, 1.0, 1.0, 0.99, 0.981, 0.974, 0.971, 0.971, 0.971, 0.971, 0.966, 0.961, 0.96, 0.96, 0.96, 0.957, 0.954, 0.952, 0.952, 0.952},
                {1.0, 1.0, 1.0, 1.0, 1.0, 0.99, 0.985, 0.985, 0.985, 0.985, 0.985, 0.98, 0.98, 0.98, 0.98, 0.98, 0.977, 0.976, 0.976, 0.976, 0.976},
                {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
            }

            ' Both indices start at 0 and keep that value if no interval matches, for example when
            ' an argument is NaN.
            Dim IX As Integer, IY As Integer

            For i As Integer = 0 To XVALS.Count - 2
                If xo >= XVALS(i) And xo <= XVALS(i + 1) Then
                    ' Ties go to the upper grid point because the test is strict. Example: xo 1.23
                    ' lies in 1.2–1.3, 0.03 from 1.2 and 0.07 from 1.3, so IX = 2.
                    If xo - XVALS(i) < XVALS(i + 1) - xo Then
                        IX = i
                    Else
                        IX = i + 1
                    End If
                    Exit For
                End If
            Next

            For j As Integer = 0 To YVALS.Count - 2
                If yo >= YVALS(j) And yo <= YVALS(j + 1) Then
                    If yo - YVALS(j) < YVALS(j + 1) - yo Then
                        IY = j
                    Else
                        IY = j + 1
                    End If
                    Exit For
                End If
            Next

            ' The row is the y index and the column the x index; e.g. xo 1.23 and yo 0.47 give IX
            ' 2, IY 5 and a coefficient of 0.902.
            Return BTABLE(IY, IX)
        End Function

    End Class
End Module
