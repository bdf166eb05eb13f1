' Estimates soil design parameters from field readings: SPT blow counts, cone resistance qC and
' limit pressure PL. The estimates cover elastic modulus, relative density, undrained strength,
' unit weight, corrected N60 and bond, and the file also draws a table of each layer's statistical
' variation settings and rescales a soil layer's fields by a unit record. Most correlations work
' in the unit set selected by MyU = 2. For any other MyU they rescale through the ratio of a
' UnitConvert(1) field to the same field of UnitConvert(MyU - 1), and the bond functions also
' bring PL into that set first. The Su and Liao-Whitman N60 estimates have variants that also
' write the formula steps to a FractionBuilder. RATIO and PA are handed back through ByRef as side
' results.
Imports HelixPile.GeometryHelpers
Imports HelixPile.ModMain
Imports HelixPile.DEEPEX_DataBase3D
Imports HelixPile.MOD_MATERIAL_DataBase
Imports HelixPile.MOD_3D_Project
Partial Module MODsoils


    '=== FUNCTIONS ROUTINE ==================================================================================
    '=======================================================================================================

    '=== 23. ADDITIONAL SUBROUTINES =========================================================================
#Region "23.ADDITIONAL FUNCTIONS"

    '==== 23.1 STATISTIC PARAMETERS CORRELATIONS ============================================================
    '23.1.1 Soil_EST_E_BowlesSiltySand
    Function Soil_EST_E_BowlesSiltySand(ByRef Nspt As Double, ByVal MyU As Integer) As Double
        ' Linear in Nspt, computed for MyU = 2: Nspt = 10 gives 0.3 × 16 × 1000 = 4800, returned
        ' as 4800.0. Other MyU values multiply by the SectionModulus ratio before the one-decimal
        ' rounding. Nspt = 0 still yields 1800.
        Dim MyVal As Double
        ' Bowles solutions sandy soils
        MyVal = 0.3 * (Nspt + 6) * 1000.0

        '----------------------------------------------------------------------------------------------------
        ' unit conversion check
        '----------------------------------------------------------------------------------------------------
        If MyU <> 2 Then MyVal *= UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
        '----------------------------------------------------------------------------------------------------

        ' finalize 
        Soil_EST_E_BowlesSiltySand = Math.Round(MyVal, 1)
    End Function

    '23.1.2 Soil_EST_E_25NSPT
    Function Soil_EST_E_25NSPT(ByRef Nspt As Double, ByRef MyU As Integer) As Double
        ' Proportional to Nspt: Nspt = 10 gives 25000 for MyU = 2. Other MyU values apply the same
        ' SectionModulus ratio, and the result is rounded to one decimal.
        Dim MyVal As Double
        MyVal = Nspt * 2.5 * 1000.0
        '----------------------------------------------------------------------------------------------------
        ' unit conversion check
        '----------------------------------------------------------------------------------------------------
        ' Pa 
        If MyU <> 2 Then MyVal *= UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
        '----------------------------------------------------------------------------------------------------

        ' finalize 
        Soil_EST_E_25NSPT = Math.Round(MyVal, 1)
    End Function

    '23.1.3 Soil_EST_E_qC
    Function Soil_EST_E_qC(ByRef qC As Double, ByRef v As Double, ByRef MyU As Integer) As Double
        Dim MyVal As Double
        ' qC = 2 gives 5.5 × 2 × 1000 = 11000 before unit scaling. Unlike the two Nspt modulus
        ' estimates above, this one is returned without rounding.
        MyVal = 5.5 * qC * 1000.0

        '----------------------------------------------------------------------------------------------------
        ' unit conversion check
        '----------------------------------------------------------------------------------------------------
        If MyU <> 2 Then MyVal *= UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
        '----------------------------------------------------------------------------------------------------

        ' finalize 
        Soil_EST_E_qC = MyVal
    End Function

    '23.1.4 Soil_EST_DR_Sand_Nspt
    Function Soil_EST_DR_Sand_Nspt(ByRef N As Double) As Double
        ' EST Densità relativa DR Skempton 1986 Sand Esterno ps
        ' IN ps
        ' OUT DR %
        Dim MyVal As Double
        Dim PA As Double
        PA = 1000.0
        ' Cubic in N divided by 1000, giving DR in percent: N = 10 gives (174.8 − 3980.1 + 32138 +
        ' 2436.5) / 1000 ≈ 30.77, and N = 40 gives ≈ 78.49. Only the top is clamped at 100, so N =
        ' 0 returns 2.4365. Soil_EST_GT_Nspt divides this result by 100 for Type 2.
        MyVal = ((0.1748 * (N ^ 3) - 39.801 * (N ^ 2) + 3213.8 * N + 2436.5) / (PA))
        ' limite a 100% 
        MyVal = Math.Min(MyVal, 100.0)

        Soil_EST_DR_Sand_Nspt = MyVal
    End Function

    '23.1.5 Soil_EST_DR_Sand_Qc_Jamiolkowski1988
    Function Soil_EST_DR_Sand_Qc_Jamiolkowski1988(ByRef qC As Double, ByRef SVE As Double, ByRef MyU As Integer) As Double
        Dim MyVal As Double
        Dim PR As Double
        ' in ps
        PR = 98.07 'KPa
        ' The reference value 98.07 is scaled into the MyU units before use, so qC and SVE must
        ' already be in those units. With MyU = 2, qC = 10000 and SVE = 100: sqrt(9807) ≈ 99.03,
        ' 10000 / 99.03 ≈ 100.98, log10 ≈ 2.004, and 68 × 1.004 ≈ 68.29. The result is clipped to
        ' 0–100 and rounded to two decimals, and a caught exception gives 0.
        Try
            ' unit conversion
            If MyU <> 2 Then PR *= UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
            MyVal = 68.0 * (Math.Log10((qC / Math.Sqrt(PR * SVE))) - 1)
        Catch ex As Exception
            MyVal = 0.0
        End Try
        MyVal = Math.Max(MyVal, 0.0)
        MyVal = Math.Min(MyVal, 100.0)
        Soil_EST_DR_Sand_Qc_Jamiolkowski1988 = Math.Round(MyVal, 2)
    End Function

    '23.1.6 Soil_EST_Su_Nspt
    Function Soil_EST_Su_Nspt(ByRef N As Double, ByRef MyU As Double) As Double
        ' EST Sherman F(C) : F  : Nspt 
        ' in ps
        ' in ps
        Dim MyVal As Double
        ' The constants depend on MyU. For MyU ≤ 1, PA = 2116 and the floor 200 are used as they
        ' are. For MyU > 1, PA = 101.3 and the floor 10 are both scaled by the CohesionCoefficient
        ' ratio. The result is Su = max(0.06 × N × PA, floor). With MyU = 2 and N = 10 that is
        ' 60.78, while N = 1 gives 6.078 and is raised to the floor of 10.
        Dim PA, MinSu As Double
        PA = 2116.0
        MinSu = 200.0
        ' unit conversion
        If MyU > 1 Then
            MinSu = 10.0
            PA = 101.3
            MinSu *= UnitConvert(1).CohesionCoefficient / UnitConvert(MyU - 1).CohesionCoefficient
            PA *= UnitConvert(1).CohesionCoefficient / UnitConvert(MyU - 1).CohesionCoefficient
        End If
        MyVal = Math.Max(0.06 * N * PA, MinSu)

        Soil_EST_Su_Nspt = MyVal
    End Function
    ''' <summary>
    ''' Same correlation as Soil_EST_Su_Nspt, but for MyU ≤ 1 the constants are 2.116 and 0.2, one
    ''' thousandth of those above; the MyU &gt; 1 branch is identical. Three lines are appended to
    ''' MyXL in this order: the product 0.06 N_SPT × PA, the minimum Su, then the governing Su. Each
    ''' is labelled with Project3D.GeneralInfo.UnitS.
    ''' </summary>
    Function Soil_EST_Su_Nspt_KSF(ByRef N As Double, ByRef MyU As Double, ByRef MyXL As FormulaFormatting.FractionBuilder) As Double
        ' EST Sherman F(C) : F  : Nspt 
        ' in ps
        ' in ps
        Dim MyVal As Double
        Dim PA, MinSu As Double
        PA = 2.116
        MinSu = 0.2
        ' unit conversion
        If MyU > 1 Then
            MinSu = 10.0
            PA = 101.3
            MinSu *= UnitConvert(1).CohesionCoefficient / UnitConvert(MyU - 1).CohesionCoefficient
            PA *= UnitConvert(1).CohesionCoefficient / UnitConvert(MyU - 1).CohesionCoefficient
        End If
        With MyXL

            .Add_TwoParameterMultiply("S", "u", "0.06 N", "SPT", Math.Round(PA, 5), "", Math.Round(0.06 * N * PA, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)


            .Add_SimpleEqual("S", "u.min", Math.Round(MinSu, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS & "(min value)")

            ' This max is the value the third line reports. For example, N = 10 with MyU ≤ 1 gives
            ' 0.06 × 10 × 2.116 = 1.2696, which is above the 0.2 floor and is shown as 1.27.
            MyVal = Math.Max(0.06 * N * PA, MinSu)
            .Add_SimpleEqual("S", "u", Math.Round(MyVal, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)

        End With
        Soil_EST_Su_Nspt_KSF = MyVal
    End Function
    Function Soil_EST_Su_qCNK(ByRef SVT As Double, ByRef Nk As Double, ByRef qC As Double) As Double
        ' EST su with : 
        ' Scheurt smith  
        ' in ps
        ' in ps
        ' in ps
        Dim MyVal As Double
        ' Net cone resistance divided by Nk: qC = 1000, SVT = 100 and Nk = 15 give 60. No unit
        ' conversion happens, so all three inputs must share units. A caught exception returns 0.
        Try
            MyVal = (qC - SVT) / Nk
        Catch ex As Exception
            MyVal = 0
        End Try
        Soil_EST_Su_qCNK = MyVal
    End Function
    '23.1.8 Soil_EST_Su_PI_OCR
    Function Soil_EST_Su_PI_OCR(ByRef OCR As Double, ByRef SVE As Double, ByRef PIindex As Double, ByRef RATIO As Double) As Double
        ' EST Su/sv dal PI e OCR 
        ' in ps
        ' in ps : sv' 
        ' IN ps
        ' OUT Su
        Dim MyVal As Double
        ' RATIO is an output through ByRef, so the caller receives the Su/σv' ratio as well as Su.
        ' PIindex = 20 and OCR = 1 give RATIO = 0.11 + 0.074 = 0.184, so Su = 18.4 for SVE = 100.
        ' OCR = 2 multiplies RATIO by 2^0.8 ≈ 1.741, giving 0.320. On an exception both outputs
        ' become 0, and a negative Su is clipped to 0.
        Try
            RATIO = (0.11 + 0.0037 * PIindex) * OCR ^ 0.8

            MyVal = RATIO * SVE
        Catch ex As Exception
            MyVal = 0.0
            RATIO = 0.0
        End Try
        MyVal = Math.Max(MyVal, 0.0)
        Soil_EST_Su_PI_OCR = MyVal
    End Function

    '23.1.9 Soil_EST_FR_Sand_Nspt
    Function Soil_EST_FR_Sand_Nspt(ByRef N As Double) As Double
        ' EST Funzionerateo Muromachi (1988) per 0.3-0.4D < x < 3-4D Sand settlement
        ' IN ps
        ' OUT  tnm2
        Dim MyVal As Double
        Dim PA As Double
        ' @400 diam h
        PA = 1000000.0
        ' Quartic in N divided by 1e6. The constant term alone gives 26 at N = 0, and N = 10 gives
        ' (−3360 + 60427 − 506400 + 4387240 + 26000000) / 1e6 ≈ 29.94. There is no clamping and no
        ' MyU conversion.
        MyVal = (-0.336 * (N ^ 4) + 60.427 * (N ^ 3) - 5064.0 * (N ^ 2) + 438724 * N + 26000000) / PA

        Soil_EST_FR_Sand_Nspt = MyVal
    End Function

    '23.1.10 Soil_EST_GT_Nspt
    Function Soil_EST_GT_Nspt(ByRef Nspt As Double, ByVal Type As Integer, ByRef MyU As Double) As Double
        ' EST Gamma theta umido (Meyerhof, 2014)
        ' in ps
        ' out 
        Dim MyVal As Double
        ' First an index is built: N/30 for any Type other than 2, or the Skempton DR divided by
        ' 100 for Type 2. Bounds g2 (lower) and g1 (upper) are then chosen by Type and unit
        ' branch. The result is g2 + index × (g1 − g2), so the index places the unit weight
        ' between the two bounds.
        Dim g1, g2 As Double
        Dim myrounds As Integer
        myrounds = 0
        ' 23.1.2 EST DR
        If Type <> 2 Then
            MyVal = Nspt / 30.0
        Else
            MyVal = Soil_EST_DR_Sand_Nspt(Nspt) / 100.0
        End If
        ' unit conversion check case sabbia
        If MyU >= 2 Then
            ' For MyU ≥ 2 the bounds are scaled by the Gravity ratio and the result is rounded to
            ' one decimal. Type 1, MyU = 2, Nspt = 15 gives index 0.5 and 18 + 0.5 × 4 = 20.0.
            ' Type 2 with Nspt = 10 uses DR ≈ 30.77 %, giving 17 + 0.3077 × 7 ≈ 19.2.
            myrounds = 1
            Select Case Type
                ' Type 0 caps the index at 1.1 rather than 1.0, so its result can exceed g1. Nspt
                ' ≥ 33 gives 18 + 1.1 × 4 = 22.4 before scaling.
                Case 0
                    ' limite superiore
                    g1 = 22.0
                    ' limite inferiore
                    g2 = 18.0
                    ' correction
                    MyVal = Math.Min(MyVal, 1.1)
                Case 1
                    'Clay
                    ' limite superiore
                    g1 = 22.0
                    ' limite inferiore
                    g2 = 18.0
                    ' correction
                    MyVal = Math.Min(MyVal, 1.0)

                Case 2
                    ' Sand
                    ' limite superiore
                    g1 = 24.0
                    ' limite inferiore
                    g2 = 17.0
                    ' correction
                    MyVal = Math.Min(MyVal, 1.0)
            End Select
            ' unit conversion
            g1 *= UnitConvert(1).Gravity / UnitConvert(MyU - 1).Gravity
            g2 *= UnitConvert(1).Gravity / UnitConvert(MyU - 1).Gravity
        End If
        ' unit conversion check case Rock
        If MyU = 1 Then
            ' For MyU = 1 the bounds are fixed and unconverted, and myrounds stays 0, so the
            ' result is a whole number. Type 1 with Nspt = 15 gives 100 + 0.5 × 40 = 120. When MyU
            ' is below 1, or Type is outside 0–2, no branch sets g1 and g2, so both stay 0 and the
            ' function returns 0.
            Select Case Type
                Case 0
                    'Rock
                    g1 = 130
                    g2 = 105.0
                    ' correction
                    MyVal = Math.Min(MyVal, 1.1)
                Case 1
                    'Clay
                    g1 = 140.0
                    g2 = 100.0
                    ' correction
                    MyVal = Math.Min(MyVal, 1.0)
                Case 2
                    ' Sand
                    g1 = 140.0
                    g2 = 105.0
                    ' correction
                    MyVal = Math.Min(MyVal, 1.0)
            End Select
        End If

        ' finalize
        Soil_EST_GT_Nspt = Math.Round(MyVal * (g1 - g2) + g2, myrounds)
    End Function
    '23.1.11 Soil_EST_N60_LiaoWhitman
    Public Function AdjustN60ByStress(n60 As Double, sve1 As Double, sve2 As Double,
                                  Optional maxCn As Double = 2.0) As Double
        ' Rescales N60 from stress sve1 to sve2 using factors sqrt(100 / σ), each capped at maxCn.
        ' Zero or negative stresses, and a negative n60, throw ArgumentException; n60 = 0 is
        ' accepted. For n60 = 20, sve1 = 25 and sve2 = 100: cn1 = 2 and cn2 = 1, giving 40. With
        ' sve1 = 16 the factor would be 2.5 but is capped to 2, so the result is still 40.
        If sve1 <= 0 Or sve2 <= 0 Or n60 < 0 Then
            Throw New ArgumentException("Inputs must be positive and non-zero.")
        End If

        ' Factors correction
        Dim cn1 As Double = Math.Sqrt(100 / sve1) ' Correction factor 1
        Dim cn2 As Double = Math.Sqrt(100 / sve2) ' Correction factor 2

        ' Limit for safe
        If cn1 > maxCn Then cn1 = maxCn
        If cn2 > maxCn Then cn2 = maxCn

        ' N60 adjusted
        Return n60 * cn1 / cn2
    End Function
    Function Soil_EST_N60_LiaoWhitman(ByRef Nspt As Double, ByRef sve As Double, ByRef nEFF As Double, ByRef MyU As Integer, ByRef PA As Double) As Double
        ' EST N60 Liao & Whitman for efficiency 60% to 72%
        ' in ps
        ' in ps
        ' in ()
        ' out Tnm2
        ' OUT Pa is needed for subsequent corrections
        Dim MyVal As Double
        ' PA is ByRef and is overwritten with 98, scaled by the SectionModulus ratio when MyU ≠ 2,
        ' so the caller receives it in its own units for later corrections. The result is Nspt ×
        ' (nEFF / 60) × (PA / sve)^0.58. Nspt = 20, nEFF = 60 and sve = PA give 20. Halving sve
        ' gives 20 × 2^0.58 ≈ 29.9, and nEFF = 72 multiplies the result by 1.2.
        PA = 98.0   'kPa fattore per sabbie 96-98
        'unit conversion check
        Dim PAcon As Double
        PAcon = 1.0
        If MyU <> 2 Then PAcon *= UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
        PA *= PAcon
        Try
            ' EST da NSPT
            MyVal = Nspt * (nEFF / 60) * (PA / sve) ^ (0.58)
        Catch ex As Exception
            MyVal = 0.0
        End Try
        Soil_EST_N60_LiaoWhitman = MyVal
    End Function
    ''' <summary>
    ''' Same computation and same ByRef PA output as the overload above, with the formula also
    ''' written to MyXL.
    ''' </summary>
    Function Soil_EST_N60_LiaoWhitman(ByRef Nspt As Double, ByRef sve As Double, ByRef nEFF As Double, ByRef MyU As Integer, ByRef PA As Double, ByRef MyXL As FormulaFormatting.FractionBuilder) As Double
        ' EST N60 Liao & Whitman for efficiency 60% to 72%
        ' in ps
        ' in ps
        ' in ()
        ' out Tnm2
        ' OUT Pa is needed for subsequent corrections
        Dim MyVal As Double
        PA = 98.0   'kPa fattore per sabbie 96-98
        'unit conversion check
        Dim PAcon As Double
        PAcon = 1.0
        If MyU <> 2 Then PAcon *= UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
        PA *= PAcon
        Try
            ' EST da NSPT
            MyVal = Nspt * (nEFF / 60) * (PA / sve) ^ (0.58)
            With MyXL
                ' The arrays are parallel over six terms: CoreZ holds each term's main text, CoreE
                ' its subscript, highZ a superscript and footZ a footnote. Only highZ(5) is set,
                ' which puts the 0.58 exponent on the closing parenthesis, and footZ stays empty.
                ' Add_MergeGeneric receives them with the left side N subscript 60 and the rounded
                ' result.
                Dim CoreZ(5) As String
                Dim CoreE(5) As String
                Dim highZ(5) As String
                Dim highE(5) As String
                Dim footZ(5) As String
                CoreZ(0) = "N"
                CoreE(0) = "SPT"
                CoreZ(1) = "(n" & GREEK_Sigma
                CoreE(1) = "Eff"
                CoreZ(2) = "/60)"
                CoreE(2) = ""
                CoreZ(3) = "(P"
                CoreE(3) = "REF"
                CoreZ(4) = "/" & GREEK_Sigma
                CoreE(4) = "ve"
                CoreZ(5) = ")"
                highZ(5) = "0.58"
                .Add_MergeGeneric("N", "60", highZ, CoreZ, CoreE, footZ, Math.Round(MyVal, 3), "Liao Whitman corrected SPT")
            End With
        Catch ex As Exception
            ' On an exception the returned value is 0, and a plain "N60 = 0" line is written in
            ' place of the formula.
            MyVal = 0.0
            With MyXL
                .Add_SimpleEqual("N", "60", "0", " corrected SPT")
            End With
        End Try
        Soil_EST_N60_LiaoWhitman = MyVal
    End Function

    '23.1.12 Soil_EST_N60_Jamiolkowski
    Function Soil_EST_N60_Jamiolkowski(ByRef Nspt As Double, ByRef sve As Double, ByRef nEFF As Double, ByRef MyU As Integer, ByRef PA As Double) As Double
        ' EST N60 Jamiolkowski
        ' in ps
        ' in ps
        ' in ()
        ' out Tnm2
        ' OUT Pa is needed for subsequent corrections
        Dim MyVal As Double
        ' Computes the same expression, with the same ByRef PA output, as
        ' Soil_EST_N60_LiaoWhitman, so both give equal results for equal inputs.
        PA = 98.0   'kPa fattore per sabbie 96-98
        'unit conversion check
        Dim PAcon As Double
        PAcon = 1.0
        If MyU <> 2 Then PAcon *= UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
        PA *= PAcon
        Try
            ' EST da NSPT
            MyVal = Nspt * (nEFF / 60) * (PA / sve) ^ (0.58)
        Catch ex As Exception
            MyVal = 0.0
        End Try
        Soil_EST_N60_Jamiolkowski = MyVal
    End Function

    '23.1.13 Soil_EST_BondPL_FHWA2003
    Function Soil_EST_BondPL_FHWA2003(ByRef PL As Double, ByVal MyU As Integer) As Double

        ' PL is first brought into the MyU = 2 set by the inverse DensityFactor ratio
        ' (UnitConvert(MyU - 1) over UnitConvert(1)). Only then is the parabola 14 × PL × (6 − PL)
        ' applied. It peaks at PL = 3 with 126, and after the clamp it is 0 for PL ≥ 6 or PL ≤ 0.
        ' For example, PL = 2 gives 14 × 2 × 4 = 112.
        Dim PLcon, MyVal As Double
        ' 2003 FHWA U 
        Try
            PLcon = PL
            ' unit conversion check 
            If MyU <> 2 Then PLcon *= UnitConvert(MyU - 1).DensityFactor / UnitConvert(1).DensityFactor
            MyVal = 14 * PLcon * (6 - PLcon)
            MyVal = Math.Max(MyVal, 0.0)
            ' unit conversion check 
            If MyU > 2 Then
                ' The output conversion branches on MyU. Above 2 the SectionModulus ratio applies,
                ' and MyU = 5 is further scaled by 0.0001. MyU = 1 applies the ratio and then ×
                ' 1000 / 144, while MyU = 2 keeps the value as computed. The empty Catch leaves
                ' MyVal at whatever stage it reached. The final rounding uses the decimal count o
                ' of UnitConvert(MyU - 1).
                MyVal *= UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
                ' kNm2 to tnm2
                If MyU = 5 Then
                    MyVal *= 0.0001
                End If
                ' kPa
            ElseIf MyU = 1 Then
                MyVal *= UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
                ' pnl in kPa
                MyVal *= 1000.0
                ' psi to psf
                MyVal *= 1 / 144.0
            End If
        Catch ex As Exception
        End Try
        Soil_EST_BondPL_FHWA2003 = Math.Round(MyVal, UnitConvert(MyU - 1).o)
    End Function

    '23.1.14 Soil_EST_BondPL_FranceProject62
    Function Soil_EST_BondPL_FranceProject62(ByRef PL As Double, ByVal MyU As Integer, ByVal GraphNumber As Integer) As Double
        ' GraphNumber picks the curve. Cases 1–4 share one shape: a parabola rising from 0 to
        ' Ypress = 0.04 × G at PLcon = xpress = 1 + 0.5 × G, then flat. Cases 5 and 6 floor PL and
        ' take the lower of two lines, and case 7 is a single line. Any other GraphNumber leaves
        ' MyVal at 0.
        Dim PLcon, MyVal, x As Double
        Try
            PLcon = PL
            ' unit conversion check 
            If MyU <> 2 Then PLcon *= UnitConvert(MyU - 1).DensityFactor / UnitConvert(1).DensityFactor
            ' PAR Loss Y/N 
            If GraphNumber >= 1 And GraphNumber <= 4 Then
                ' points 
                Dim Ypress, xpress As Double
                ' stress max
                Ypress = GraphNumber * 0.04
                xpress = 1 + 0.5 * GraphNumber
                'linear behaviour
                If PLcon / xpress < 1.0 Then
                    ' Example G = 2: Ypress = 0.08 and xpress = 2. PL = 1 gives 0.08 × 0.5 × 1.5 =
                    ' 0.06, which is 60 after the × 1000, and any PL ≥ 2 gives 80.
                    MyVal = Ypress * (PLcon / xpress) * (2 - PLcon / xpress)
                Else
                    MyVal = Ypress
                End If
            ElseIf GraphNumber = 5 Then
                PLcon = Math.Max(0.2, PLcon)
                ' PL = 2 gives min(1.8 / 9, 5.3 / 32) = min(0.2, 0.1656), so the second line
                ' governs there. A PL below 0.2 is lifted to 0.2, which yields 0.
                MyVal = Math.Min((PLcon - 0.2) / 9, (PLcon + 3.3) / 32)
            ElseIf GraphNumber = 6 Then
                PLcon = Math.Max(1.0, PLcon)
                MyVal = Math.Min((PLcon + 0.4) / 9, (PLcon + 4.0) / 32)
            ElseIf GraphNumber = 7 Then
                'end J 1.3.2.2
                MyVal = Math.Max((PLcon + 0.4) / 10, 0)
            End If
            ' meter to mm
            MyVal *= 1000.0
            ' unit conversion check 17
            If MyU > 2 Then
                ' Above MyU = 2 the PressureRatio ratio applies. For MyU = 1, the 0.001 and the
                ' trailing × 1000 cancel, so the scaled value is multiplied only by the
                ' DensityFactor ratio; MyU = 2 is left unchanged.
                MyVal *= UnitConvert(1).PressureRatio / UnitConvert(MyU - 1).PressureRatio
            ElseIf MyU = 1 Then
                MyVal *= 0.001
                MyVal *= UnitConvert(1).DensityFactor / UnitConvert(MyU - 1).DensityFactor * 1000.0
            End If
        Catch ex As Exception
        End Try
        Soil_EST_BondPL_FranceProject62 = Math.Round(MyVal, UnitConvert(MyU - 1).o)
    End Function

    '23.1.15 Soil_EST_BondPL_Bustamante
    Function Soil_EST_BondPL_Bustamante(ByRef PL As Double, ByVal MyU As Integer, ByVal GraphNumber As Integer) As Double
        ' Eight fitted curves are selected by GraphNumber on the converted PLcon. All are linear
        ' except cases 3 and 4, which are quartics, and a GraphNumber outside 1–8 returns 0. Case
        ' 1 with PL = 2 gives 0.1 × 2 + 0.05 = 0.25, which becomes 250 before the same output
        ' conversion as Soil_EST_BondPL_FranceProject62.
        Dim PLcon, MyVal, x As Double
        Try
            PLcon = PL
            ' unit conversion check 
            If MyU <> 2 Then PLcon *= UnitConvert(MyU - 1).DensityFactor / UnitConvert(1).DensityFactor
            ' PL in KPa Y/N 
            Select Case GraphNumber
                Case 1
                    'Sable grossier sec dense
                    MyVal = 0.1 * PLcon + 0.05
                Case 2
                    'Sable grossier submerge´ dense
                    MyVal = 0.1 * PLcon
                Case 3
                    'Sable propre” submerge´ moyen
                    MyVal = -0.014617 * PLcon ^ 4 + 0.094583 * PLcon ^ 3 - 0.223903 * PLcon ^ 2 + 0.319505 * PLcon + 0.000231
                Case 4
                    'Sable propre” sec moyen
                    MyVal = -0.0025 * PLcon ^ 4 + 0.021574 * PLcon ^ 3 - 0.068403 * PLcon ^ 2 + 0.149239 * PLcon - 0.000010
                Case 5
                    'Tres, argile” moyen
                    'end J 1.3.2.1
                    MyVal = 0.0821 * PLcon + 0.1179
                Case 6
                    'Tres, argile” faible
                    'end J 1.3.2.1
                    MyVal = 0.0471 * PLcon + 0.1029
                Case 7
                    'Argile molle et vase”s
                    MyVal = 0.119 * PLcon + 0.081
                Case 8
                    'Argile tres, dure
                    MyVal = 0.0974 * PLcon + 0.0626
            End Select
            ' meter to mm
            MyVal *= 1000.0
            ' unit conversion check 17
            If MyU > 2 Then
                MyVal *= UnitConvert(1).PressureRatio / UnitConvert(MyU - 1).PressureRatio
            ElseIf MyU = 1 Then
                MyVal *= 0.001
                MyVal *= UnitConvert(1).DensityFactor / UnitConvert(MyU - 1).DensityFactor * 1000.0
            End If
        Catch ex As Exception
        End Try
        Soil_EST_BondPL_Bustamante = Math.Round(MyVal, UnitConvert(MyU - 1).o)
    End Function
    '23.1.16 Soil_EST_BondPL_Xp_P_94_240
    Function Soil_EST_BondPL_Xp_P_94_240(ByRef PL As Double, ByVal MyU As Integer, ByVal GraphNumber As Integer) As Double
        ' Each case caps PLcon before evaluating its quadratic, so the bond stops growing past the
        ' cap. Case 1 caps at 3.6, giving −0.0168 × 12.96 + 0.2384 × 3.6 ≈ 0.6405, or 640.5 before
        ' output conversion, for every converted PL ≥ 3.6. A GraphNumber outside 1–6 returns 0.
        Dim PLcon, MyVal, x As Double
        Try
            PLcon = PL
            ' unit conversion check 
            If MyU <> 2 Then PLcon *= UnitConvert(MyU - 1).DensityFactor / UnitConvert(1).DensityFactor
            ' PL in KPa Y/N 
            Select Case GraphNumber
                Case 1
                    PLcon = Math.Min(PLcon, 3.6)
                    MyVal = -0.0168 * PLcon ^ 2 + 0.2384 * PLcon
                Case 2
                    PLcon = Math.Min(PLcon, 5.0)
                    MyVal = -0.0032 * PLcon ^ 2 + 0.1127 * PLcon
                Case 3
                    'D Moyen a` Dense
                    PLcon = Math.Min(PLcon, 4.0)
                    MyVal = -0.0134 * PLcon ^ 2 + 0.108 * PLcon
                Case 4
                    'Glaise raide a` plastique
                    PLcon = Math.Min(PLcon, 3.0)
                    MyVal = -0.016 * PLcon ^ 2 + 0.0915 * PLcon
                Case 5
                    'End E 1.3.3
                    'Sol limonevase
                    PLcon = Math.Min(PLcon, 3.0)
                    MyVal = -0.0082 * PLcon ^ 2 + 0.0598 * PLcon
                Case 6
                    'Sol peu compact 
                    PLcon = Math.Min(PLcon, 4.0)
                    MyVal = -0.0029 * PLcon ^ 2 + 0.0267 * PLcon
            End Select
            ' meter to mm
            MyVal *= 1000.0
            ' unit conversion check 17
            If MyU > 2 Then
                MyVal *= UnitConvert(1).PressureRatio / UnitConvert(MyU - 1).PressureRatio
            ElseIf MyU = 1 Then
                MyVal *= 0.001
                MyVal *= UnitConvert(1).DensityFactor / UnitConvert(MyU - 1).DensityFactor * 1000.0
            End If
        Catch ex As Exception
        End Try
        Soil_EST_BondPL_Xp_P_94_240 = Math.Round(MyVal, UnitConvert(MyU - 1).o)
    End Function
    '23.1.17  Print_SoilUsedTable
    Sub Print_SoilStatTable(ByRef SL() As EarthPressure.SoilLayer2, ByRef g As System.Drawing.Graphics, _
                                        ByRef MyXo As Integer, ByRef MyYo As Integer, _
                                        ByVal MyFontTitle As Font, ByVal MyFontCells As Font)
        ' STAMPA Tabella END 12.1.x
        ' INPUT
        ' g graphic obj
        ' SLL table soils
        ' MetaX xo
        ' MetaY Yo Page
        ' OUTPUT
        '             Used, STD DEV Phi, C, SU
        ' table variables
        Dim MyTable(,) As String
        ' MyTable's first index selects the field: name, Used, Stat type, then the seven STD
        ' entries. Second-index slots 0 and 1 hold the two header lines, and layer myc occupies
        ' slot myc + 1. The second ReDim replaces the first, so the final shape is (9, NumC + 1).
        ' Element 0 of SL is never read because the loop starts at 1.
        Dim NumR, myr, NumC, myc As Integer
        ' numero di strati 
        NumC = (SL.GetUpperBound(0))
        ReDim MyTable(9, NumC + 2)
        ' dimensionamento tabella Stampa 
        ReDim MyTable(9, NumC + 1)
        ' intestazioni tabella   
        MyTable(0, 0) = "Soil"
        MyTable(1, 0) = "Used"
        MyTable(2, 0) = "Stat"
        MyTable(3, 0) = "STD"
        MyTable(4, 0) = "STD"
        MyTable(5, 0) = "STD"
        MyTable(6, 0) = "STD"
        MyTable(7, 0) = "STD"
        MyTable(8, 0) = "STD"
        MyTable(9, 0) = "STD"

        MyTable(0, 1) = "Type"
        MyTable(1, 1) = "Vary"
        MyTable(2, 1) = "Type"
        MyTable(3, 1) = "Fr"
        MyTable(4, 1) = "c'"
        MyTable(5, 1) = "Su"
        MyTable(6, 1) = "E"
        MyTable(7, 1) = "K"
        MyTable(8, 1) = "EXP"
        MyTable(9, 1) = "Rur"
        Dim yy, x As Integer
        For myc = 1 To NumC
            ' NUMERATION 
            yy = myc + 1

            ' soil 
            If SL(myc).Name <> "" Then MyTable(0, yy) = SL(myc).Name Else MyTable(0, yy) = " "
            If SL(myc).UseInVariation Then MyTable(1, yy) = "Yes" Else MyTable(1, yy) = "No"
            If SL(myc).Use_Percentages Then MyTable(2, yy) = "%" Else MyTable(2, yy) = "VAL."
            If SL(myc).UseInVariation Then
                ' Each varied property reads "STD, LIMmD+LIMmU" with two decimals. For example,
                ' STD_Fr = 2.5, LIMmD_Fr = 1 and LIMmU_Fr = 1.5 print "2.5, 1+1.5". Layers not
                ' used in variation show N/A in all seven cells.
                MyTable(3, yy) = Math.Round(SL(myc).STD_Fr, 2) & ", " & Math.Round(SL(myc).LIMmD_Fr, 2) & "+" & Math.Round(SL(myc).LIMmU_Fr, 2)
                MyTable(4, yy) = Math.Round(SL(myc).STD_c, 2) & ", " & Math.Round(SL(myc).LIMmD_c, 2) & "+" & Math.Round(SL(myc).LIMmU_c, 2)
                MyTable(5, yy) = Math.Round(SL(myc).STD_Su, 2) & ", " & Math.Round(SL(myc).LIMmD_Su, 2) & "+" & Math.Round(SL(myc).LIMmU_Su, 2)
                MyTable(6, yy) = Math.Round(SL(myc).STD_E, 2) & ", " & Math.Round(SL(myc).LIMmD_E, 2) & "+" & Math.Round(SL(myc).LIMmU_E, 2)
                MyTable(7, yy) = Math.Round(SL(myc).STD_K, 2) & ", " & Math.Round(SL(myc).LIMmD_K, 2) & "+" & Math.Round(SL(myc).LIMmU_K, 2)
                MyTable(8, yy) = Math.Round(SL(myc).STD_mE, 2) & ", " & Math.Round(SL(myc).LIMmD_mE, 2) & "+" & Math.Round(SL(myc).LIMmU_mE, 2)
                MyTable(9, yy) = Math.Round(SL(myc).STD_Rur, 2) & ", " & Math.Round(SL(myc).LIMmD_Rur, 2) & "+" & Math.Round(SL(myc).LIMmU_Rur, 2)
            Else
                MyTable(3, yy) = "N/A"
                MyTable(4, yy) = "N/A"
                MyTable(5, yy) = "N/A"
                MyTable(6, yy) = "N/A"
                MyTable(7, yy) = "N/A"
                MyTable(8, yy) = "N/A"
                MyTable(9, yy) = "N/A"
            End If

        Next

        ' After the loop yy equals NumC + 1, and it is passed to DrawTableGR. With no layers (NumC
        ' = 0) the loop never runs and yy stays 0.
        Dim MyTableTitle As String
        ' disegna tabella
        ' TITLE
        MyTableTitle = "Table: Statistical Parameters for Soils"
        ' ROUNDINGS for paper printing
        DrawTableGR(g, True, 0, yy, 1, MyXo, MyYo, MyTable, True, MyTableTitle, 8, 700, MyFontTitle, MyFontCells, False)

        ' legenda
        Dim MySolidBrush As New SolidBrush(Color.Black)
        ' The notation line is drawn at MyYo plus NumC + 3 multiples of ROCK_TYPE_Conglomerate,
        ' placing it below the table. The font and brush are created here and disposed right after
        ' drawing.
        Dim MyFont As New Font("Arial", 10, FontStyle.Regular)
        ' nota
        MyTableTitle = "Notation: STD= Standard Deviation, - min Factor x STD + max factor x STD"
        'note 
        g.DrawString(MyTableTitle, MyFont, MySolidBrush, MyXo, (MyYo + (NumC + 3) * ROCK_TYPE_Conglomerate))
        MyFont.Dispose()
        MySolidBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Multiplies each listed field of S in place by the factor in U for its kind:
    ''' CohesionCoefficient, Gravity, L, SectionModulus, FrictionFactor, PressureRatio,
    ''' DensityFactor or Dx. InterfaceFriction, Kwu and Ks_Nails use SectionModulus / L. Each call
    ''' scales the fields again, so the caller must apply a given U only once per layer.
    ''' </summary>
    Sub ModifyUnits_Soil(ByRef S As EarthPressure.SoilLayer2, U As UnitConversions.UnitConversion, DoRound As Boolean)
        S.Cohesion *= U.CohesionCoefficient
        S.UndrainedShearStrength *= U.CohesionCoefficient
        S.UnitWeightDry *= U.Gravity
        S.UnitWeightTotal *= U.Gravity
        S.ShearStiffnessX *= U.L
        S.ShearStiffnessZ *= U.L
        S.Pa *= U.SectionModulus
        S.ElasticModulus *= U.SectionModulus
        S.Eu *= U.SectionModulus
        S.Pref *= U.SectionModulus
        S.RockQu *= U.SectionModulus
        S.qBearingULT *= U.SectionModulus
        S.InterfaceFriction *= U.SectionModulus / U.L
        S.kReese *= U.FrictionFactor
        S.Kwu *= U.SectionModulus / U.L
        S.Ks_Nails *= U.SectionModulus / U.L
        S.Bond *= U.PressureRatio
        S.BondNails *= U.PressureRatio
        S.qC *= U.SectionModulus
        S.qS *= U.SectionModulus
        S.SVeff *= U.SectionModulus
        S.SVtot *= U.SectionModulus
        S.PL *= U.DensityFactor
        S.SuStart *= U.SectionModulus
        S.RockJoint_Thickness *= U.Dx
        S.RockJoint_Spacing *= U.Dx
        ' Rounding is optional and uses U's decimal counts by kind (p, k, i, o, n), with a fixed 2
        ' for Ks_Nails and Kwu. RockQu, InterfaceFriction, kReese, qC, qS, SVeff, SVtot and the
        ' rock joint fields are scaled but not rounded here.
        If DoRound Then
            S.Cohesion = Math.Round(S.Cohesion, U.p)
            S.UndrainedShearStrength = Math.Round(S.UndrainedShearStrength, U.p)
            S.UnitWeightDry = Math.Round(S.UnitWeightDry, U.k)
            S.UnitWeightTotal = Math.Round(S.UnitWeightTotal, U.k)
            ' Shear stiffness is rounded only above 0.1, so a small stiffness is not rounded to
            ' zero by a low decimal count.
            If S.ShearStiffnessX > 0.1 Then S.ShearStiffnessX = Math.Round(S.ShearStiffnessX, U.i)
            If S.ShearStiffnessZ > 0.1 Then S.ShearStiffnessZ = Math.Round(S.ShearStiffnessZ, U.i)
            S.Pa = Math.Round(S.Pa, U.o)
            S.Pref = Math.Round(S.Pref, U.o)
            S.ElasticModulus = Math.Round(S.ElasticModulus, U.o)
            S.Eu = Math.Round(S.Eu, U.o)
            S.qBearingULT = Math.Round(S.qBearingULT, U.o)
            S.Ks_Nails = Math.Round(S.Ks_Nails, 2)
            S.Kwu = Math.Round(S.Kwu, 2)
            S.Bond = Math.Round(S.Bond, U.n)
            S.BondNails = Math.Round(S.BondNails, U.n)
            S.PL = Math.Round(S.PL, U.n)
            S.SuStart = Math.Round(S.SuStart, U.p)
        End If
    End Sub
#End Region
End Module
