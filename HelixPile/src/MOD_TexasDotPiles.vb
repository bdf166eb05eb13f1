''' <summary>
''' Computes ultimate pile side resistance and point bearing from Texas Cone penetration data, and
''' writes each step as a formula line into a FractionBuilder so the report shows how each number
''' was reached. The entry functions split on the blow count. Counts up to about 100 use soil-type
''' divisors on N. Higher counts are turned into inches of penetration per 100 blows (1200 / N) and
''' passed to rock-type curves. The _Salman variants swap in rock-specific high-count curves that
''' can blend hard and weathered shale by RQD. The 2024 variants use regression formulas fed by
''' penetration or unconfined strength and return -0.01 when the layer or its data do not qualify.
''' </summary>
Module MOD_TexasDotPiles
    Public Class TXDOTpileCap
        '-----------------------------
        'Determine ultimate side resistance
        '-----------------------------
        Public Shared Function SideShearULT(ByRef S As EarthPressure.SoilLayer2, ByRef Nval As Double, ByRef Conv As Double,
                                IsDrilled As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim ReturnVal As Double
            ' MaxSkin, twice Conv, is what both helpers below receive as their conversion
            ' argument; e.g. Conv = 1 hands them 2.
            Dim MaxSkin As Double = 2 * Conv
            ' Exactly 100 blows stays in this low-count branch, while PointBearing sends 100 to
            ' its high-count branch because it tests < 100.
            If Nval <= 100 Then
                MyXML.Add_SimpleText("Determine side resistance from TxDOT Texas Cone method for smaller than 100 bpf:")
                ' Worked example: N = 40 in clay with liquid limit 60 gives divisor 50, so with
                ' Conv = 1 the helper returns 2 × 40 × 2 / 50 = 3.2.
                ReturnVal = SideShearNsmaller100(S, Nval, MaxSkin, MyXML)
                ' Drilled piles keep 70 % of the low-count value, so the 3.2 above becomes 2.24;
                ' the high-count branch gets no such reduction.
                If IsDrilled = True Then
                    ReturnVal = ReturnVal * 0.7
                End If
            Else
                MyXML.Add_SimpleText("Determine side resistance from TxDOT Texas Cone method for high blow counts>= 100bpf:")
                ' 12 / N × 100 is the penetration in inches for 100 blows, e.g. N = 200 gives 6
                ' inches; since N exceeds 100 here, the result stays below 12 inches and no
                ' division by zero can occur.
                Dim mySkin As Double = 12 / Nval * 100
                ReturnVal = SideShearHighNvals(mySkin, MaxSkin, MyXML)
            End If
            Return ReturnVal
        End Function

        ''' <summary>
        ''' Divides twice the blow count by a soil-dependent number, so a smaller divisor means more
        ''' resistance; each chosen divisor is echoed to the report before the final fraction line.
        ''' </summary>
        Public Shared Function SideShearNsmaller100(ByRef S As EarthPressure.SoilLayer2, ByRef Nval As Double, ByRef Conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            ' 80 remains for clay without a positive liquid limit (no divisor line is written
            ' then), for sand with at most 20 % fines and for unlisted soil types.
            Dim a As Double = 80
            Select Case S.SoilType
                Case 1
                    If S.LLlimit > 0 Then
                        If S.LLlimit > 50 Then
                            a = 50
                            MyXML.Add_SimpleEqual("c", "tx", "50", " for clays with liquid limit>50")
                        Else
                            a = 60
                            MyXML.Add_SimpleEqual("c", "tx", "60", " for clays with liquid limit <=50")
                        End If
                    End If
                Case 0 'sand
                    ' A fines content of exactly 20 counts as the lower group and keeps 80.
                    If S.PercentFines > 20 Then
                        a = 70
                        MyXML.Add_SimpleEqual("c", "tx", "70", " for sands with more than 20% fines")
                    Else
                        MyXML.Add_SimpleEqual("c", "tx", "80", " for sands with max 20% fines")
                    End If
                Case 2 'silt
                    a = 70
                    MyXML.Add_SimpleEqual("c", "tx", "70", " for silts")
                Case Else
                    MyXML.Add_SimpleEqual("c", "tx", "80", " for soils not clay/silt/sand")
            End Select
            MyXML.Add_SimpleEqual("N", "tx", Math.Round(Nval, 3), " Texas Cone bpf")
            MyXML.Add_SimpleEqual("m", "tsf", Conv, " conversion factor from TSF to " & MOD_3D_Project.GeneralInfo.UnitS)
            ' Negative blow counts are floored at 0, giving zero resistance instead of a negative
            ' value. Example: silt with N = 35 and conversion 2 gives 2 × 35 × 2 / 70 = 2.
            Dim ReturnVal As Double = 2 * Math.Max(Nval, 0) * Conv / a
            MyXML.Add_FractionTwoByOne("t", "f.ult.TexasCone", "", "2 N", "tx", "m", "TSF", "",
                                       "c", "tx", "", Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & "(2 factor converts to ultimate resistance)")
            Return ReturnVal
        End Function

        ''' <summary>
        ''' Reads a capped curve of resistance against penetration per 100 blows: fixed values at 2
        ''' inches or less and at 8 inches or more, with a power law in between, so less penetration
        ''' gives more resistance.
        ''' </summary>
        Public Shared Function SideShearHighNvals(ByRef InchesPer100BPF As Double, ByRef conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim ReturnVal As Double
            Dim inches As Double = InchesPer100BPF
            MyXML.Add_SimpleEqual("N", "tx.d", Math.Round(inches, 3), " inches per 100 blows from Texas Cone")
            MyXML.Add_SimpleEqual("m", "tsf", conv, " conversion factor from TSF to " & MOD_3D_Project.GeneralInfo.UnitS)
            ' Both ends are inclusive, so exactly 2 inches takes 9.75 and exactly 8 inches takes
            ' 2.55.
            If inches <= 2 Then
                ReturnVal = 9.75 * conv
                MyXML.Add_TwoParameterMultiply("t", "f.ult.TexasCone", "2 x 3.25 ", "", "m", "TSF",
                                               Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " for 2 inch/100 bpf of less (3 for ultimate value)")
            ElseIf inches >= 8 Then
                ReturnVal = 2.55 * conv
                MyXML.Add_TwoParameterMultiply("t", "f.ult.TexasCone", "2 x 0.85 ", "", "m", "TSF",
                                               Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " for 8 inch/100 bpf or more (3 for ultimate value)")
            Else
                ' The power law runs from about 9.39 at 2 inches down to 2.55 at 8 inches (times
                ' conv); e.g. 6 inches gives 18.0084 × 6^-0.94 ≈ 3.34 × conv.
                ReturnVal = 18.008399999999998 * inches ^ -0.94 * conv
                MyXML.Add_ThreeParameterMerge("t", "f.ult.TexasCone", "2 x", "", "", "", "",
                                              "6.0028 m", "tsf", "", "", "N", "tx.d", "-0.94", "",
                                              Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            End If
            Return ReturnVal
        End Function

        ''' <summary>
        ''' Same split as SideShearULT but for base resistance; it writes the conversion-factor line
        ''' itself and then passes 2 × Conv to the helpers, as the side path does.
        ''' </summary>
        Public Shared Function PointBearing(ByRef s As EarthPressure.SoilLayer2, ByRef Nval As Double, ByRef Conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim maxskin As Double = Conv * 2
            MyXML.Add_SimpleEqual("m", "tsf", Conv, " conversion factor from TSF to " & MOD_3D_Project.GeneralInfo.UnitS)
            ' Strict < 100, so N = 100 gives 1200 / 100 = 12 inches, which the high-count routine
            ' treats as 8 inches or more.
            If Nval < 100 Then
                Return PointBearingNsmaller100(s, Nval, maxskin, MyXML)
            Else
                ' 1200 / N equals the 12 / N × 100 used on the side path; e.g. N = 300 gives 4
                ' inches.
                Dim Inches As Double = 1200 / Nval
                Return PointBearingHighNvals(Inches, maxskin, MyXML)
            End If
        End Function

        ''' <summary>
        ''' Same pattern as SideShearNsmaller100, with point-bearing divisors and a default of 18.6;
        ''' in the calculation, silt and sand with over 20 % fines both use 16.3.
        ''' </summary>
        Public Shared Function PointBearingNsmaller100(ByRef S As EarthPressure.SoilLayer2, ByRef Nval As Double, ByRef Conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim a As Double = 18.6
            Select Case S.SoilType
                Case 1
                    If S.LLlimit > 0 Then
                        If S.LLlimit > 50 Then
                            a = 19.5
                            MyXML.Add_SimpleEqual("c", "tx.b", "19.5", " for clays with liquid limit>50")
                        Else
                            a = 16.6
                            MyXML.Add_SimpleEqual("c", "tx.b", "16.6", " for clays with liquid limit <=50")
                        End If
                    End If
                Case 0 'sand
                    If S.PercentFines > 20 Then
                        a = 16.3
                        MyXML.Add_SimpleEqual("c", "tx.b", "16.3", " for sands with more than 20% fines")
                    Else
                        MyXML.Add_SimpleEqual("c", "tx.b", "18.6", " for sands")
                    End If
                Case 2 'silt
                    a = 16.3
                    MyXML.Add_SimpleEqual("c", "tx.b", "16.6", " for silts")
                Case Else
                    MyXML.Add_SimpleEqual("c", "tx.b", "18.6", " for other soils")
            End Select

            ' Example: sand with 10 % fines and N = 50 keeps 18.6, so with conversion 2 the result
            ' is 2 × 50 / 18.6 × 2 ≈ 10.75.
            Dim ReturnVal As Double = 2 * Math.Max(Nval, 0) / a * Conv
            MyXML.Add_FractionTwoByOne("q", "point.ult.TexasCone", "", "2 N", "tx", "m", "TSF", "",
                                            "c", "tx.b", "", Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & "(2 factor converts to ultimate resistance)")
            Return ReturnVal
        End Function

        ''' <summary>
        ''' Point-bearing counterpart of SideShearHighNvals: 62 × conv at 2 inches or less, 10 ×
        ''' conv at 8 inches or more, and a near-inverse power law between.
        ''' </summary>
        Public Shared Function PointBearingHighNvals(ByRef InchesPer100BPF As Double, ByRef conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim ReturnVal As Double

            Dim inches As Double = InchesPer100BPF
            MyXML.Add_SimpleEqual("N", "tx.d", Math.Round(inches, 3), " inches per 100 blows from Texas Cone")

            If inches <= 2 Then
                ReturnVal = 62 * conv
                MyXML.Add_TwoParameterMultiply("q", "point.ult.TexasCone", "2 x 31 ", "", "m", "TSF",
                                               Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " for 2 inch/100 bpf of less (2 for ultimate value)")
            ElseIf inches >= 8 Then
                ReturnVal = 10 * conv
                MyXML.Add_TwoParameterMultiply("q", "point.ult.TexasCone", "2 x 5 ", "", "m", "TSF",
                                               Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " for 8 inch/100 bpf or more (2 for ultimate value)")
            Else
                ' Exponent -1.001 makes this almost 122.48 / inches; e.g. 4 inches gives about
                ' 30.6 × conv, and at 2 inches it gives about 61.2, just below the 62 used at 2
                ' inches or less.
                ReturnVal = 122.48 * inches ^ -1.001 * conv
                MyXML.Add_ThreeParameterMerge("q", "point.ult.TexasCone", "2 x", "", "", "", "",
                                              "61.24 m", "tsf", "", "", "N", "tx.d", "-1.001", "",
                                              Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            End If
            Return ReturnVal
        End Function

        ''' <summary>
        ''' Same as SideShearULT below 100 blows; above that, the layer's rock type picks the curve,
        ''' and for shale the RQD may blend values.
        ''' </summary>
        Public Shared Function SideShearULT_Salman(ByRef S As EarthPressure.SoilLayer2, ByRef Nval As Double, ByRef Conv As Double,
                               IsDrilled As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MyRQD As Double, ByVal ForceHardShale As Boolean) As Double
            Dim ReturnVal As Double
            Dim MaxSkin As Double = 2 * Conv
            If Nval <= 100 Then
                MyXML.Add_SimpleText("Determine side resistance from TxDOT Texas Cone method for smaller than 100 bpf:")
                MyXML.Add_SimpleText("Salman modifications not applicable, use standard TXdot graphs")
                ReturnVal = SideShearNsmaller100(S, Nval, MaxSkin, MyXML)
                If IsDrilled = True Then
                    ReturnVal = ReturnVal * 0.7
                End If
            Else
                MyXML.Add_SimpleText("Determine side resistance from TxDOT Texas Cone method for high blow counts>= 100bpf modified by Salman et. al. 2021:")
                ' Same 1200 / N conversion as the plain side path.
                Dim mySkin As Double = 12 / Nval * 100
                ' CInt rounds, so only an RQD below -0.5 counts as missing and is replaced by the
                ' layer's RQD; because MyRQD is ByRef, the caller's variable also receives that
                ' value.
                If CInt(MyRQD) < 0 Then MyRQD = S.RQD
                ReturnVal = SideShearHighNvals_Salman(S.RockExactType, mySkin, MaxSkin, MyXML, MyRQD, ForceHardShale)
            End If
            Return ReturnVal
        End Function


        ''' <summary>
        ''' Dispatches on the rock code: 1 to the limestone curve, 5 to the shale blend, 7 to
        ''' sandstone, and any other code to the generic TxDOT curve. Only the shale path reads RQD
        ''' and ForceHardShale.
        ''' </summary>
        Public Shared Function SideShearHighNvals_Salman(ByRef MyRockType As Integer, ByRef InchesPer100BPF As Double, ByRef conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MyRQD As Double, ByVal ForceHardShale As Boolean) As Double
            Select Case MyRockType
                Case 1
                    Return SideShearHighNvals_Limestone(InchesPer100BPF, conv, MyXML)
                Case 5
                    Return SideShearHighNvals_Shale(InchesPer100BPF, conv, MyXML, MyRQD, ForceHardShale)
                Case 7
                    Return SideShearHighNvals_Sandstone(InchesPer100BPF, conv, MyXML)
                Case Else
                    Return SideShearHighNvals(InchesPer100BPF, conv, MyXML)
            End Select
        End Function

        ''' <summary>
        ''' Same three-part shape as SideShearHighNvals with limestone constants: 10.5 × conv at 2
        ''' inches or less and 2.55 × conv at 8 inches or more.
        ''' </summary>
        Public Shared Function SideShearHighNvals_Limestone(ByRef InchesPer100BPF As Double, ByRef conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim ReturnVal As Double
            Dim inches As Double = InchesPer100BPF
            MyXML.Add_SimpleEqual("N", "tx.d", Math.Round(inches, 3), " inches per 100 blows from Texas Cone")
            MyXML.Add_SimpleEqual("m", "tsf", conv, " conversion factor from TSF to " & MOD_3D_Project.GeneralInfo.UnitS)
            If inches <= 2 Then
                ReturnVal = 10.5 * conv
                MyXML.Add_TwoParameterMultiply("t", "f.ult.Salman.Limestone", "3 x 3.5 ", "", "m", "TSF",
                                               Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " for 2 inch/100 bpf of less (3 for ultimate value)")
            ElseIf inches >= 8 Then
                ReturnVal = 2.55 * conv
                MyXML.Add_TwoParameterMultiply("t", "f.ult.Salman.Limestone", "3 x 0.85 ", "", "m", "TSF",
                                               Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " for 8 inch/100 bpf or more (3 for ultimate value)")
            Else
                ' The power law meets both end values (about 10.51 at 2 inches and 2.56 at 8
                ' inches); e.g. 4 inches gives about 5.18 × conv.
                ReturnVal = 21.2889 * inches ^ -1.019 * conv
                MyXML.Add_ThreeParameterMerge("t", "f.ult.Salman.Limestone", "3 x", "", "", "", "",
                                              "7.0963 m", "tsf", "", "", "N", "tx.d", "-1.019", "",
                                              Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            End If
            Return ReturnVal
        End Function
        ''' <summary>
        ''' Sandstone version of the three-part curve: 13.05 × conv at 2 inches or less, 2.55 × conv
        ''' at 8 inches or more.
        ''' </summary>
        Public Shared Function SideShearHighNvals_Sandstone(ByRef InchesPer100BPF As Double, ByRef conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim ReturnVal As Double
            Dim inches As Double = InchesPer100BPF
            MyXML.Add_SimpleEqual("N", "tx.d", Math.Round(inches, 3), " inches per 100 blows from Texas Cone")
            MyXML.Add_SimpleEqual("m", "tsf", conv, " conversion factor from TSF to " & MOD_3D_Project.GeneralInfo.UnitS)
            If inches <= 2 Then
                ReturnVal = 13.049999999999999 * conv
                MyXML.Add_TwoParameterMultiply("t", "f.ult.Salman.Sandstone", "3 x 4.35 ", "", "m", "TSF",
                                               Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " for 2 inch/100 bpf of less (3 for ultimate value)")
            ElseIf inches >= 8 Then
                ReturnVal = 2.55 * conv
                MyXML.Add_TwoParameterMultiply("t", "f.ult.Salman.Sandstone", "3 x 0.85 ", "", "m", "TSF",
                                               Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " for 8 inch/100 bpf or more (3 for ultimate value)")
            Else
                ' e.g. 4 inches gives 29.4933 × 4^-1.151 ≈ 5.98 × conv.
                ReturnVal = 29.493299999999998 * inches ^ -1.151 * conv
                MyXML.Add_ThreeParameterMerge("t", "f.ult.Salman.Sandstone", "3 x", "", "", "", "",
                                              "9.8311 m", "tsf", "", "", "N", "tx.d", "-1.151", "",
                                              Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            End If
            Return ReturnVal
        End Function

        ''' <summary>
        ''' Hard-shale side resistance: 3.15 × conv at 2 inches or less, 1.8 × conv at 8 inches or
        ''' more, and a value between those two points otherwise.
        ''' </summary>
        Public Shared Function SideShearHighNvals_HardShale(ByRef InchesPer100BPF As Double, ByRef conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim ReturnVal As Double
            Dim inches As Double = InchesPer100BPF
            MyXML.Add_SimpleEqual("N", "tx.d", Math.Round(inches, 3), " inches per 100 blows from Texas Cone")
            MyXML.Add_SimpleEqual("m", "tsf", conv, " conversion factor from TSF to " & MOD_3D_Project.GeneralInfo.UnitS)
            If inches <= 2 Then
                ReturnVal = 3.1500000000000004 * conv
                MyXML.Add_TwoParameterMultiply("t", "f.ult.Salman.HardShale", "3 x 4.2 ", "", "m", "TSF",
                                               Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " for 2 inch/100 bpf of less (3 for ultimate value)")
            ElseIf inches >= 8 Then
                ReturnVal = 1.7999999999999998 * conv
                MyXML.Add_TwoParameterMultiply("t", "f.ult.Salman.HardShale", "3 x 0.6 ", "", "m", "TSF",
                                               Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " for 8 inch/100 bpf or more (3 for ultimate value)")
            Else
                Dim x1 As Double = 2
                Dim y1 As Double = 3.1500000000000004 * conv
                Dim x2 As Double = 8
                Dim y2 As Double = 1.7999999999999998 * conv
                ' Find_VALinBetweenX receives the end points (2, 3.15 × conv) and (8, 1.8 × conv);
                ' read as the straight line named in the report text, 5 inches gives 2.475 × conv.
                ReturnVal = GeometryHelpers.Find_VALinBetweenX(inches, x1, y1, x2, y2)
                MyXML.Add_SimpleEqual("t", "f.ult.Salman.HardShale", Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " linear interpolation between 2 and 8 inch/100 bpf or more (3 for ultimate value)")
            End If
            Return ReturnVal
        End Function
        ''' <summary>
        ''' Weathered shale gets a fixed 1.8 × conv regardless of penetration, the same value hard
        ''' shale reaches at 8 inches or more.
        ''' </summary>
        Public Shared Function SideShearHighNvals_WeatheredShale(ByRef conv As Double,
                                                          ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim ReturnVal As Double
            ReturnVal = 1.7999999999999998 * conv
            MyXML.Add_SimpleEqual("t", "f.ult.Salman.WeatheredShale", Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " independent of TXcone value")
            Return ReturnVal
        End Function
        ''' <summary>
        ''' Both end-member values are computed first, so their report lines appear whichever is
        ''' chosen, and RQD then sets the point between them.
        ''' </summary>
        Public Shared Function SideShearHighNvals_Shale(ByRef InchesPer100BPF As Double, ByRef conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder,
                                                        ByRef RQD As Double, ByRef ForceHardShale As Boolean) As Double
            Dim ReturnVal As Double
            ' RQD is clamped to 0..100 before testing, so negative values act as 0 (pure
            ' weathered) and values above 100 act as 100.
            Dim TestRQD As Double = Math.Max(RQD, 0)
            TestRQD = Math.Min(TestRQD, 100)
            MyXML.Add_SimpleText("Linearly interpolate ultimate shear resistance between hard and weathered shale using RQD")
            Dim Hval As Double = SideShearHighNvals_HardShale(InchesPer100BPF, conv, MyXML)
            Dim Weval As Double = SideShearHighNvals_WeatheredShale(conv, MyXML)
            ' ForceHardShale overrides RQD completely.
            If TestRQD >= 100 Or ForceHardShale = True Then
                ReturnVal = Hval
            ElseIf TestRQD = 0 Then
                ReturnVal = Weval
            Else
                ' Blend over RQD 0 to 100: at 2 inches or less, RQD 50 lies halfway between 1.8
                ' and 3.15, i.e. 2.475 × conv. At 8 inches or more both ends equal 1.8 × conv, so
                ' RQD has no effect there.
                ReturnVal = GeometryHelpers.Find_VALinBetweenX(TestRQD, 0, Weval, 100, Hval)
            End If
            MyXML.Add_SimpleEqual("t", "f.ult.Salman.Shale", Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            Return ReturnVal
        End Function

        ''' <summary>
        ''' Only shale (5) and sandstone (7) get their own point-bearing rules; limestone and every
        ''' other code use the generic TxDOT curve.
        ''' </summary>
        Public Shared Function PointBearingHighNvals_Salman(ByRef InchesPer100BPF As Double, ByRef conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MyRockType As Integer, ByRef MyRQD As Double,
                                                     ByVal ForceHardShale As Boolean) As Double
            Select Case MyRockType
                Case 5 'shale
                    Dim HardValue As Double = PointBearingHighNvals_HardShale(InchesPer100BPF, conv, MyXML)
                    Dim WeVal As Double = PointBearingHighNvals_WeatheredShale(conv, MyXML)
                    ' RQD of 75 or more, or ForceHardShale, takes the hard value outright, while
                    ' lower RQD blends on a 0 to 100 scale; RQD 74 lands 74 % of the way from
                    ' weathered to hard, and 75 gives the full hard value.
                    If MyRQD >= 75 Or ForceHardShale = True Then
                        Return HardValue
                    End If
                    ' Negative RQD is raised to 0, which yields the weathered value.
                    Dim testRQD As Double = Math.Max(MyRQD, 0)
                    Dim ReturnVal As Double = GeometryHelpers.Find_VALinBetweenX(testRQD, 0, WeVal, 100, HardValue)
                    MyXML.Add_SimpleEqual("t", "f.ult.Salman.Shale", Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " interpolated based on RQD")
                    Return ReturnVal
                Case 7 'sandstone
                    Return PointBearingHighNvals_Sandstone(InchesPer100BPF, conv, MyXML)
                Case Else
                    Return PointBearingHighNvals(InchesPer100BPF, conv, MyXML)
            End Select
        End Function

        ''' <summary>
        ''' Three ranges of penetration: 100 × conv at 2 inches or less, a table lookup at 8 inches
        ''' or more, and a capped power law between.
        ''' </summary>
        Public Shared Function PointBearingHighNvals_Sandstone(ByRef InchesPer100BPF As Double, ByRef conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim ReturnVal As Double
            Dim inches As Double = InchesPer100BPF
            MyXML.Add_SimpleEqual("N", "tx.d", Math.Round(inches, 3), " inches per 100 blows from Texas Cone")
            If inches <= 2 Then
                ReturnVal = 100 * conv
                MyXML.Add_TwoParameterMultiply("q", "point.ult.Salman.Sandtone", "2 x 50 ", "", "m", "TSF",
                                               Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " for 2 inch/100 bpf of less (2 for ultimate value)")
            ElseIf inches >= 8 Then
                ReturnVal = 10 * conv
                Dim Xes(2) As Double 'inches per 100 blow
                Dim YessksfperSI(2) As Double '(ksf) per .1 inch/100 bpf (converts double input)
                Xes(0) = 8
                Xes(1) = 10
                Xes(2) = 12
                YessksfperSI(0) = 24
                YessksfperSI(1) = 22.7 '1 point extrapolated from curve -22.7 seems to be melitably linear between 8 and 12
                YessksfperSI(2) = 20.64 'extrapolated from curve
                Dim exact As Integer = 0
                ' The table covers 8 to 12 inches with points 24, 22.7 and 20.64; ReturnVal goes
                ' into Find_VALatX holding the 10 × conv set above, and whatever it holds
                ' afterwards is multiplied by conv.
                GeometryHelpers.Find_VALatX(Xes, YessksfperSI, inches, ReturnVal, exact)
                ReturnVal = ReturnVal * conv
                MyXML.Add_SimpleEqual("q", "point.ult.Salman.Shale.Sandstone", Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " interpolated")
            Else
                ' The power law exceeds 100 near 2 inches (about 101.8 at 2), and Math.Min keeps
                ' it no higher than the value used at 2 inches or less; e.g. 4 inches gives 252.66
                ' × 4^-1.312 ≈ 41.0 × conv.
                ReturnVal = 252.66 * inches ^ -1.312 * conv
                ReturnVal = Math.Min(ReturnVal, 100 * conv)
                MyXML.Add_ThreeParameterMerge("q", "point.ult.Salman.Sandstone", "2 x", "", "", "", "",
                                              "126.33 m", "tsf", "", "", "N", "tx.d", "-1.312", "",
                                              Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            End If
            Return ReturnVal
        End Function
        ''' <summary>
        ''' Hard-shale point bearing: 45.3 × conv at 2 inches or less, the same 8-to-12-inch table
        ''' as sandstone at 8 inches or more, and an eight-point curve between whose readings are
        ''' doubled.
        ''' </summary>
        Public Shared Function PointBearingHighNvals_HardShale(ByRef InchesPer100BPF As Double, ByRef conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim inches As Double = InchesPer100BPF
            MyXML.Add_SimpleEqual("N", "tx.d", Math.Round(inches, 3), " inches per 100 blows from Texas Cone")
            If inches <= 2 Then
                Dim ReturnVal As Double = 45.3 * conv
                MyXML.Add_TwoParameterMultiply("q", "point.ult.Salman.HardShale", "2 x 22.65 ", "", "m", "TSF",
                                               Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " for 2 inch/100 bpf of less (2 for ultimate value)")
                Return ReturnVal
            ElseIf inches >= 8 Then
                Dim ReturnVal As Double = 10 * conv
                Dim Xes(2) As Double 'inches per 100 blow
                Dim YessksfperSI(2) As Double '(ksf) per .1 inch/100 bpf (converts double input)
                Xes(0) = 8
                Xes(1) = 10
                Xes(2) = 12
                YessksfperSI(0) = 24
                YessksfperSI(1) = 22.7 '1 point extrapolated from curve -22.7 seems to be melitably linear between 8 and 12
                YessksfperSI(2) = 20.64 'extrapolated from curve
                Dim exact As Integer = 0
                GeometryHelpers.Find_VALatX(Xes, YessksfperSI, inches, ReturnVal, exact)
                ReturnVal = ReturnVal * conv
                MyXML.Add_SimpleEqual("q", "point.ult.Salman.Shale.Sandstone", Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " interpolated")
                Return ReturnVal
            Else
                ' The curve holds two points at x = 4 (16 and 12.5), giving a drop at 4 inches;
                ' which one is read exactly at 4 depends on Find_VALatX. Doubled, the first point,
                ' 22.65 at 2 inches, gives the 45.3 used at 2 inches or less.
                Dim Xes(7) As Double 'inches per 100 blow
                Dim YessksfperSI(7) As Double '(ksf) per .1 inch/100 bpf (converts double input)
                Xes(0) = 2
                Xes(1) = 2.35
                Xes(2) = 4
                Xes(3) = 4
                Xes(4) = 5
                Xes(5) = 6
                Xes(6) = 7
                Xes(7) = 8
                YessksfperSI(0) = 22.65
                YessksfperSI(1) = 20
                YessksfperSI(2) = 16
                YessksfperSI(3) = 12.5
                YessksfperSI(4) = 10.75
                YessksfperSI(5) = 9.75
                YessksfperSI(6) = 8.75
                YessksfperSI(7) = 8
                Dim exact As Integer = 0
                Dim ReturnVal As Double
                GeometryHelpers.Find_VALatX(Xes, YessksfperSI, inches, ReturnVal, exact)
                ' Doubling applies only to this middle table: 5 inches reads 10.75 and returns
                ' 21.5 × conv, and 3 inches read along the line from (2.35, 20) to (4, 16) is
                ' about 18.42, giving about 36.8 × conv.
                ReturnVal = ReturnVal * 2 * conv
                MyXML.Add_SimpleEqual("q", "point.ult.Salman.Shale.Sandstone", Math.Round(ReturnVal, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " interpolated")
                Return ReturnVal
            End If
        End Function
        ''' <summary>
        ''' Weathered-shale base value is a fixed 5.4 × conv whatever the penetration; its report
        ''' line shows a text expression in place of the number.
        ''' </summary>
        Public Shared Function PointBearingHighNvals_WeatheredShale(ByRef conv As Double,
                                                            ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim ReturnVal As Double = 5.3999999999999995 * conv
            MyXML.Add_SimpleEqual("q", "point.ult.ShaleWeathered", "Nc x c x FS = 9 x 0.6 ksf x 2", MOD_3D_Project.Project3D.GeneralInfo.UnitS & " conservative estimate")
            Return ReturnVal
        End Function

        ''' <summary>
        ''' Like PointBearing, except that the high-count branch passes the rock type and an RQD on
        ''' to PointBearingHighNvals_Salman.
        ''' </summary>
        Public Shared Function PointBearingSalman(ByRef s As EarthPressure.SoilLayer2, ByRef Nval As Double, ByRef Conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder,
                                            ByRef MyRQD As Double, ByVal ForceHardShale As Boolean) As Double
            Dim maxskin As Double = Conv * 2
            MyXML.Add_SimpleEqual("m", "tsf", Conv, " conversion factor from TSF to " & MOD_3D_Project.GeneralInfo.UnitS)
            If Nval < 100 Then
                Return PointBearingNsmaller100(s, Nval, maxskin, MyXML)
            Else
                Dim Inches As Double = 1200 / Nval
                Dim testRQD As Double = s.RQD
                ' Only a positive MyRQD replaces the layer's RQD, so 0 falls back to the layer
                ' value; SideShearULT_Salman instead falls back only below -0.5.
                If MyRQD > 0 Then testRQD = MyRQD
                Return PointBearingHighNvals_Salman(Inches, maxskin, MyXML, s.RockExactType, testRQD, ForceHardShale)
            End If
        End Function

        '------------------------------------------------------------------------------------------------------------------
        '-- Salman Chapter 9 2024 updates
        ''' <summary>Determine ultimate side resistance from SalmanChapter 9 2024 Updates</summary>
        ''' <param name="DontLimitTCP">true if you do not want to limit TCP to a minimum of 2 inches</param>
        Public Shared Function SideShearULT_Salman2024(ByRef S As EarthPressure.SoilLayer2, ByRef Nval As Double, ByRef Conv As Double,
                               IsDrilled As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MyRQD As Double, ByRef REC As Double, ByVal ForceSoilQU As Boolean,
                                                       ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DontLimitTCP As Boolean) As Double
            Dim ReturnVal As Double
            ' MaxSkin reaches only the low-count branch; the rock routines do their own unit
            ' conversion from MyI and ignore Conv, and IsDrilled has no effect above 100 blows.
            Dim MaxSkin As Double = 2 * Conv
            If Nval <= 100 Then
                MyXML.Add_SimpleText("Determine side resistance from TxDOT Texas Cone method for smaller than 100 bpf:")
                MyXML.Add_SimpleText("Salman modifications not applicable, use standard TXdot graphs")
                ReturnVal = SideShearNsmaller100(S, Nval, MaxSkin, MyXML)
                If IsDrilled = True Then
                    ReturnVal = ReturnVal * 0.7
                End If
            Else
                MyXML.Add_SimpleText("Determine side resistance from TxDOT Texas Cone method for high blow counts>= 100bpf per Salman et. al. 2024:")
                ' ForceSoilQU switches from strength derived from the cone to the layer's stored
                ' RockQu; either way the result is -0.01 when the layer is not a supported rock or
                ' lacks RQD, MC or REC.
                If ForceSoilQU = False Then
                    ReturnVal = Fs_RockSalman2024FromTexasCone(S, Nval, MyRQD, REC, MyI, MyXML, ForceSoilQU, DontLimitTCP)
                Else
                    ReturnVal = Fs_RockSalman2024FromQu(S, MyRQD, REC, MyI, MyXML, DontLimitTCP)
                End If

            End If
            Return ReturnVal
        End Function

        Public Shared Function PointBearingSalman2024(ByRef s As EarthPressure.SoilLayer2, ByRef Nval As Double, ByRef Conv As Double, ByRef MyXML As FormulaFormatting.FractionBuilder,
                               ByRef MyRQD As Double, ByRef REC As Double, ByVal ForceSoilQu As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByVal DontLimitTCP As Boolean) As Double
            Dim maxskin As Double = Conv * 2
            MyXML.Add_SimpleEqual("m", "tsf", Conv, " conversion factor from TSF to " & MOD_3D_Project.GeneralInfo.UnitS)
            If Nval < 100 Then
                Return PointBearingNsmaller100(s, Nval, maxskin, MyXML)
            Else
                Dim Inches As Double = 1200 / Nval
                Dim testRQD As Double = s.RQD
                ' As in PointBearingSalman, a positive MyRQD overrides the layer RQD; the rock
                ' routine also falls back to s.RQD itself when it receives 0 or less.
                If MyRQD > 0 Then testRQD = MyRQD
                If ForceSoilQu = False Then
                    Return Fb_RockSalman2024FromTexasCone(s, Nval, testRQD, REC, MyI, ForceSoilQu, MyXML, DontLimitTCP)
                Else
                    Return Fb_RockSalman2024FromQu(s, testRQD, REC, MyI, MyXML, DontLimitTCP)
                End If
            End If
        End Function


        ''' <summary>
        ''' Strength-based side resistance: calls the cone routine with Nval = -1 and
        ''' ForceQUfromSoils = True, so the layer's RockQu is used instead of Qun_FromTCP.
        ''' </summary>
        Public Shared Function Fs_RockSalman2024FromQu(ByRef s As EarthPressure.SoilLayer2, ByRef RQD1 As Double, ByRef REC1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder, ByVal DontLimitTCP As Boolean) As Double
            Return Fs_RockSalman2024FromTexasCone(s, -1, RQD1, REC1, MyI, MyXML, True, DontLimitTCP)
        End Function

        Public Shared Function Fs_RockSalman2024FromTexasCone(ByRef s As EarthPressure.SoilLayer2, ByRef Nval As Double, ByRef RQD1 As Double, ByRef REC1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder, ByVal ForceQUfromSoils As Boolean, ByVal DontLimitTCP As Boolean) As Double
            'note the equations here calculate violate units.  QU is input in KSF (US) and output in ksf (US or metric).  TCP uses inches
            'units (US)

            If s.SoilType < 5 Then Return -0.01 'only for rock
            ' -0.01 marks a value that was not computed; every early exit below returns it, and
            ' SideShearULT_Salman2024 passes it straight on.
            Dim returnVal As Double = -0.01
            Dim rocktype_1 As Integer = s.RockExactType
            ' Only rock codes 1, 7, 5 and 19 have formulas; other rock types exit with -0.01.
            If Not New List(Of Integer) From {1, 7, 5, 19}.Contains(rocktype_1) Then Return returnVal

            ' Nval = 200 gives 6 inches; Nval = 1000 gives 1.2, which the next line raises to 2
            ' unless DontLimitTCP is set.
            Dim TCP As Double = 12 / Nval * 100
            ' The -1200 produced by the Qu entry points is not raised to 2, so fs_Salman2024 and
            ' fb_Salman2024 see a negative TCP and take their Qu-based branches.
            If DontLimitTCP = False AndAlso TCP >= 0 Then TCP = Math.Max(TCP, 2) 'max just determined by Texas Cone method

            Dim RQD_1 As Double = RQD1
            ' A caller RQD of 0 or less is treated as not given and the layer's RQD is used; only
            ' a value that is still negative aborts.
            If RQD_1 <= 0 Then RQD_1 = s.RQD
            If RQD_1 < 0 Then Return returnVal

            Dim MC_1 As Double = s.MC
            ' Moisture content comes only from the layer, and a negative value means it is
            ' missing.
            If MC_1 < 0 Then Return returnVal

            Dim REC_1 As Double = REC1
            ' Unlike RQD, a caller REC of exactly 0 is kept.
            If REC_1 < 0 Then REC_1 = s.REC
            If REC_1 < 0 Then Return returnVal
            ' Recovery is never allowed below RQD, e.g. REC 40 with RQD 60 becomes 60.
            REC_1 = Math.Max(REC_1, RQD_1)

            'correct rock type for hardest shale
            If rocktype_1 = 5 Or rocktype_1 = 19 Then
                ' Shale codes 5 and 19 switch to -1 when RockQuality exceeds 3 or RQD is under 50;
                ' -1 then takes the Case Else formulas in Qun_FromTCP and fs_Salman2024.
                If s.RockQuality > 3 Then rocktype_1 = -1
                If RQD_1 < 50 Then rocktype_1 = -1
            End If

            'determine qun from TCP if not input directly; first in units in (US)
            Dim dt As Double = s.UnitWeightDry 'The Salman equation uses weight not density;  
            Dim ConvRealToMetric As Double = 1
            Dim QuResult As Double = s.RockQu
            ' For unit systems above 1, dry unit weight is scaled by the convertor's Gravity and
            ' the stored RockQu by SectionModulus, and 1 / SectionModulus is kept to scale the
            ' final result back.
            If MyI.UnitSystem > 1 Then
                Dim MyC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(MyI.UnitSystem, 1)
                dt *= MyC.Gravity
                ConvRealToMetric = 1 / MyC.SectionModulus
                QuResult *= MyC.SectionModulus
            End If
            If ForceQUfromSoils = False Then
                ' Unless forced, strength derived from the cone replaces the stored RockQu; in the
                ' forced path the converted RockQu stays.
                QuResult = Qun_FromTCP(rocktype_1, TCP, RQD_1, REC_1, MC_1, dt, MyXML)
            End If
            ' A floor of 25 keeps strength from being very small or negative, e.g. a derived 12
            ' becomes 25.
            QuResult = Math.Max(QuResult, 25)

            'now calculate fs (in inputed US units)
            Dim myRockType As Double = rocktype_1
            ' The Double copy matches fs_Salman2024's ByRef Double parameter; copying back leaves
            ' rocktype_1 unchanged, since fs_Salman2024 never assigns it.
            Dim fs As Double = fs_Salman2024(myRockType, TCP, QuResult, RQD_1, REC_1, MyXML)
            rocktype_1 = myRockType
            'convert to metric if needed
            returnVal = fs * ConvRealToMetric
            Return returnVal
        End Function

        ''' <summary>
        ''' Base counterpart of Fs_RockSalman2024FromQu: Nval = -1 gives TCP = -1200, which skips
        ''' the 2-inch floor and sends fb_Salman2024 to its strength-based branches.
        ''' </summary>
        Public Shared Function Fb_RockSalman2024FromQu(ByRef s As EarthPressure.SoilLayer2, ByRef RQD1 As Double, ByRef REC1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder, ByVal DontLimitTCP As Boolean) As Double
            Return Fb_RockSalman2024FromTexasCone(s, -1, RQD1, REC1, MyI, True, MyXML, DontLimitTCP)
        End Function

        Public Shared Function Fb_RockSalman2024FromTexasCone(ByRef s As EarthPressure.SoilLayer2, ByRef Nval As Double, ByRef RQD1 As Double, ByRef REC1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByVal ForceQUfromSoils As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByVal DontLimitTCP As Boolean) As Double
            'note the equations here calculate violate units.  QU is input in KSF (US) and output in ksf (US or metric).  TCP uses inches
            'units (US)

            If s.SoilType < 5 Then Return -0.01 'only for rock
            Dim returnVal As Double = -0.01
            Dim rocktype_1 As Integer = s.RockExactType
            ' Same qualifying rock codes as the side routine.
            If Not New List(Of Integer) From {1, 7, 5, 19}.Contains(rocktype_1) Then Return returnVal

            Dim TCP As Double = 12 / Nval * 100
            ' The floor applies only to non-negative TCP, so the -1200 from the Qu entry point
            ' survives.
            If DontLimitTCP = False AndAlso TCP >= 0 Then TCP = Math.Max(TCP, 2) 'max just determined by Texas Cone method

            Dim RQD_1 As Double = RQD1
            ' Same RQD, MC and REC fallbacks as the side routine, including raising REC to at
            ' least RQD.
            If RQD_1 <= 0 Then RQD_1 = s.RQD
            If RQD_1 < 0 Then Return returnVal

            Dim MC_1 As Double = s.MC
            If MC_1 < 0 Then Return returnVal

            Dim REC_1 As Double = REC1
            If REC_1 < 0 Then REC_1 = s.REC
            If REC_1 < 0 Then Return returnVal
            REC_1 = Math.Max(REC_1, RQD_1)

            'determine qun from TCP (if not entered) 
            Dim dt As Double = s.UnitWeightDry 'The Salman equation uses weight not density;  
            Dim ConvRealToMetric As Double = 1
            Dim QuResult As Double = s.RockQu
            If MyI.UnitSystem > 1 Then
                Dim MyC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(MyI.UnitSystem, 1)
                dt *= MyC.Gravity
                ConvRealToMetric = 1 / MyC.SectionModulus
                QuResult *= MyC.SectionModulus
            End If
            If ForceQUfromSoils = False Then
                QuResult = Qun_FromTCP(rocktype_1, TCP, RQD_1, REC_1, MC_1, dt, MyXML)
            End If
            ' Same floor of 25 on strength as the side routine.
            QuResult = Math.Max(QuResult, 25)

            'now calculate fb (in inputed US units)
            Dim myRockType As Double = rocktype_1
            Dim fb As Double = fb_Salman2024(myRockType, TCP, QuResult, RQD_1, REC_1, MyXML)
            rocktype_1 = myRockType
            'convert to metric if needed
            returnVal = fb * ConvRealToMetric
            Return returnVal
        End Function

        ''' <summary>
        ''' Estimates cone penetration in inches from unconfined strength in ksf and RQD, with the
        ''' formula chosen by rock code.
        ''' </summary>
        Public Shared Function TCP_penetrationInchesSalman(ByRef ROCKTYPE As Integer, ByRef Qun_ksf As Double, ByRef RQD As Double, ByRef MC As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            'only RQD between 50 and 100
            'q in units_in (inches)
            Select Case ROCKTYPE
                Case 1 'limestone
                    Dim C1 As Double = 315100
                    Dim B1 As Double = -1.331
                    Dim b2 As Double = -0.8171
                    ' Example: Qun 500 and RQD 80 give 315100 × 500^-1.331 × 80^-0.8171 ≈ 2.24
                    ' inches; stronger rock or higher RQD means less penetration.
                    Return C1 * Qun_ksf ^ (B1) * RQD ^ (b2)
                Case 7 'sandstone
                    Dim C1 As Double = 315100
                    Dim B1 As Double = -1.331
                    Dim b2 As Double = -0.8171
                    Dim r As Double = C1 * Qun_ksf ^ (B1) * RQD ^ (b2)
                    ' Sandstone shares the limestone law but returns 12 inches whenever strength
                    ' is under 180 or RQD is under 50.
                    If Qun_ksf < 180 Or RQD < 50 Then
                        r = 12
                    End If
                    Return r
                Case 5 'shale
                    Dim C1 As Double = 4.189
                    Dim B1 As Double = 0.07353
                    Dim b2 As Double = 0.02168
                    Dim C2 As Double = 0.05593
                    Dim c3 As Double = -0.008081
                    ' Rational form in strength and RQD; e.g. Qun 100 and RQD 60 give 12.843 /
                    ' 6.108 ≈ 2.10 inches.
                    Return (C1 + B1 * Qun_ksf + b2 * RQD) / (1 + C2 * Qun_ksf + c3 * RQD)
                Case 19 'hardest shale
                    Dim C1 As Double = 2.005
                    Dim B1 As Double = 0.002026
                    Dim b2 As Double = -0.02687
                    Dim C2 As Double = 0.001929
                    Dim c3 As Double = -0.01378
                    Dim r As Double = (C1 + B1 * Qun_ksf + b2 * RQD) / (1 + C2 * Qun_ksf + c3 * RQD)
                    ' The formula value is computed first but replaced by 12 inches when strength
                    ' is under 10 or RQD is under 50.
                    If Qun_ksf < 10 Or RQD < 50 Then
                        Return 12
                    End If
                    Return r
                Case Else
                    Dim C1 As Double = 4.433
                    Dim B1 As Double = -0.3063
                    Dim b2 As Double = 0.1056
                    Return C1 * Qun_ksf ^ (B1) * RQD ^ (b2)
            End Select
        End Function

        ''' <summary>
        ''' Derives unconfined strength from penetration and index properties by rock code; gd is
        ''' the dry unit weight supplied by the callers, already scaled for unit systems above 1.
        ''' </summary>
        Public Shared Function Qun_FromTCP(ByRef ROCKTYPE As Integer, ByRef TCP As Double, ByRef RQD As Double, ByRef REC As Double, ByRef MC As Double,
                                           ByRef gd As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            'all units in inches
            Select Case ROCKTYPE
                Case 1 'limestone
                    Dim C1 As Double = -115.8
                    Dim m1 As Double = -0.1312
                    Dim m2 As Double = -0.4487
                    Dim m3 As Double = 1.476
                    Dim m4 As Double = -0.07384
                    ' Limestone adds a constant -115.8 to the power product, so small products
                    ' give negative strength, which the callers' floor of 25 then lifts.
                    Return C1 + TCP ^ m1 * MC ^ m2 * gd ^ m3 * REC ^ m4
                Case 7 'sandstone
                    Dim C1 As Double = 8.226 / 10 ^ 6
                    Dim m1 As Double = -0.1167
                    Dim m2 As Double = -0.7056
                    Dim m3 As Double = 3.377
                    Dim m4 As Double = 0.3998
                    ' Sandstone, like the default case, is a pure power product with a very small
                    ' constant multiplier against gd's large exponent.
                    Return C1 * TCP ^ m1 * MC ^ m2 * gd ^ m3 * REC ^ m4
                Case 5 'shale
                    Dim C1 As Double = 7962
                    Dim m1 As Double = -0.3831
                    Dim m2 As Double = -1.134
                    ' Shale uses only TCP and RQD; e.g. TCP 4 and RQD 60 give 7962 × 4^-0.3831 ×
                    ' 60^-1.134 ≈ 45.
                    Return C1 * TCP ^ m1 * RQD ^ m2
                Case 19 'hardest shale
                    ' Reduces to 120 / TCP, e.g. 4 inches gives 30.
                    Return 9600 / (TCP * 80)
                Case Else
                    Dim C1 As Double = 1.129 / 10 ^ 7
                    Dim m1 As Double = -0.227
                    Dim m2 As Double = -0.2927
                    Dim m3 As Double = 4.818
                    Dim m4 As Double = -0.3632
                    Return C1 * TCP ^ m1 * MC ^ m2 * gd ^ m3 * REC ^ m4
            End Select
        End Function

        ''' <summary>
        ''' Side resistance by rock code, with two formula sets per type: a negative TCP (from the
        ''' Qu entry points) selects the strength-based formulas, and any other TCP the
        ''' penetration-based ones.
        ''' </summary>
        Public Shared Function fs_Salman2024(ByRef ROCKTYPE As Double, ByRef TCP As Double, ByRef QUN As Double,
                                ByRef RQD As Double, ByRef REC As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim C1 As Double
            Dim m1 As Double
            Dim m2 As Double
            Select Case ROCKTYPE
                Case 1 'limestone
                    If TCP < 0 Then
                        C1 = 2002
                        m1 = -457000000
                        m2 = 347700
                        Dim m3 As Double = 9116000
                        Dim m4 As Double = -4109000
                        Return C1 * (QUN * REC * RQD) / (m1 + m2 * QUN + m3 * REC + m4 * RQD)
                    Else
                        ' Limestone and sandstone share this penetration law; e.g. TCP 4 and RQD
                        ' 80 give 0.2004 × 4^-0.1312 × 80^1.127 ≈ 23.3.
                        C1 = 0.2004
                        m1 = -0.1312
                        m2 = 1.127
                        Return C1 * TCP ^ m1 * RQD ^ m2
                    End If
                Case 7 'sandstone
                    If TCP < 0 Then
                        C1 = 0.001279
                        m1 = 1304
                        m2 = -0.1721
                        Dim m3 As Double = 5.461
                        Dim m4 As Double = -16.48
                        Return C1 * QUN * REC * RQD / (m1 + m2 * QUN + m3 * REC + m4 * RQD)
                    Else
                        C1 = 0.2004
                        m1 = -0.1312
                        m2 = 1.127
                        Return C1 * TCP ^ m1 * RQD ^ m2
                    End If
                Case 5, 19 'shale, hard shale
                    If TCP < 0 Then
                        C1 = 7.117
                        m1 = 1.413
                        m2 = 0.07491
                        ' Logistic in strength, rising toward 7.117 as QUN grows; at the floor
                        ' value QUN = 25 it gives about 5.85.
                        Return C1 / (1 + m1 * Math.Exp(-1 * m2 * QUN))
                    Else
                        C1 = -0.06359
                        m1 = 0.0003614
                        m2 = 0.0008681
                        Dim m3 As Double = -0.0002725
                        Dim m4 As Double = 0.1603
                        ' Sum of squared terms plus a constant; e.g. TCP 4, QUN 100, REC 90 and
                        ' RQD 60 give about -1.02 + 3.61 + 7.03 - 0.98 + 0.16 = 8.81.
                        Return C1 * TCP ^ 2 + m1 * QUN ^ 2 + m2 * REC ^ 2 + m3 * RQD ^ 2 + m4
                    End If
                ' Case Else also receives the -1 code that the side routine assigns to switched
                ' shale types.
                Case Else
                    If TCP < 0 Then
                        C1 = 11.96
                        m1 = 1.056
                        m2 = -1.162
                        Return C1 * m1 ^ QUN * QUN ^ m2
                    Else
                        C1 = -2209000000
                        m1 = 211700000
                        m2 = 5061000
                        Dim m3 As Double = 20820000
                        Return TCP ^ 2 * REC ^ 2 * RQD ^ 2 / (C1 + m1 * TCP + m2 * REC + m3 * RQD)
                    End If
            End Select
        End Function

        ''' <summary>
        ''' Base resistance by rock code, using the same negative-TCP switch as fs_Salman2024; only
        ''' codes 1, 7, 5 and 19 have a case, so for any other code no Return runs and the result is
        ''' the Double default 0.
        ''' </summary>
        Public Shared Function fb_Salman2024(ByRef ROCKTYPE As Double, ByRef TCP As Double, ByRef QUN As Double,
                               ByRef RQD As Double, ByRef REC As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim R1 As Double
            Dim C1 As Double
            Dim m1 As Double
            Dim m2 As Double
            Select Case ROCKTYPE
                Case 1 'limestone
                    If TCP < 0 Then
                        C1 = 611.5
                        m1 = -211.2
                        m2 = -0.0098138
                        ' Approaches 611.5 as QUN grows; QUN 500 gives about 401, and the floor
                        ' value 25 gives about 0.13.
                        R1 = C1 * Math.Exp(m1 / QUN)
                        Return R1
                    Else
                        C1 = 264.3
                        m1 = -1.152
                        ' e.g. TCP 4 gives 264.3 × 4^-1.152 ≈ 53.5.
                        Return C1 * TCP ^ m1
                    End If
                Case 7 'sandstone
                    If TCP < 0 Then
                        ' The sandstone and shale strength branches are both 2.5 × QUN, e.g. 100
                        ' gives 250.
                        R1 = 2.5 * QUN 'pierce, et al 2021 Texas DOT report page 218
                        Return R1
                    Else
                        C1 = 7.849
                        m1 = -1654
                        m2 = 425.1
                        Dim M3 As Double = 8.402
                        Dim m4 As Double = 9.072
                        ' Rational form in TCP, REC and RQD, the same shape as the shale formula
                        ' below but with different constants.
                        Return C1 * TCP * REC * RQD / (m1 + m2 * TCP + M3 * REC + m4 * RQD)
                    End If
                Case 5, 19 'shale, hard shale
                    If TCP < 0 Then
                        R1 = 2.5 * QUN 'pierce, et al 2021 Texas DOT report page 218
                        Return R1
                    Else
                        C1 = 8733
                        m1 = -2535000
                        m2 = 1014000
                        Dim M3 As Double = 16230
                        Dim m4 As Double = 7584
                        Return C1 * TCP * REC * RQD / (m1 + m2 * TCP + M3 * REC + m4 * RQD)
                    End If
            End Select
        End Function

    End Class
End Module
