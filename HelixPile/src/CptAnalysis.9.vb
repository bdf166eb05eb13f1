Partial Module CptAnalysis
    Partial Public Class SoilLayer2
        ''' <summary>
        ''' Derives this layer's soil parameters from one sample. Normalised values are written back
        ''' into ai, which is passed ByRef, and means go into the layer fields. It first iterates
        ''' the behaviour index Ic until it settles, then classifies the zone SBTn. It then
        ''' estimates unit weight, Su, sensitivity, N60, friction angle, OCR, Ko and Es in that
        ''' order, because later estimates read earlier ones. If all three readings are at or below
        ''' the resource threshold, nothing is changed.
        ''' </summary>
        Sub ProcessDataPoint(ByRef ai As CptSample, ByRef Sveff As Double, ByRef γsat As Double, ByRef uc As ProjectInfoHelper.ProjectInfo2, ByRef CorrelationPhi As Double, ByRef CorrelationOCR As Double)
            Dim i As Integer
            ' The iteration starts from the measured cone resistance. Qt is replaced with a
            ' pore-pressure corrected value only once Ic passes a limit inside the loop.
            ai.Qt = ai.ConeResistance
            If Not (ai.ConeResistance <= BinaryResources.GetDouble(8) And ai.SleeveFriction <= BinaryResources.GetDouble(8) And ai.PoreWaterPressure <= BinaryResources.GetDouble(8)) Then
                ' The iteration limit, the starting Ic estimate and the convergence tolerance are
                ' read from BinaryResources by index.
                Dim nIter As Integer = BinaryResources.GetInt(54), IC As Double = BinaryResources.GetDouble(92), dICTolerance As Double = BinaryResources.GetDouble(69)
                Do
                    i += 1
                    ai.NormalizedQt = Me.Calculate_Q_t(ai.Qt, γsat, Sveff)
                    ai.FrictionRatioPercent = Me.Calculate_FratioPercent(ai.SleeveFriction, ai.Qt, γsat)
                    ' A ratio exactly at the threshold is swapped for a different resource value,
                    ' so only ratios strictly beneath it trigger the early exit below.
                    If ai.FrictionRatioPercent = BinaryResources.GetDouble(8) Then ai.FrictionRatioPercent = BinaryResources.GetDouble(241)
                    ' The early exit leaves MeanIc, SBTn and all other layer fields untouched. ai,
                    ' however, already carries the new NormalizedQt and FrictionRatioPercent.
                    If ai.FrictionRatioPercent < BinaryResources.GetDouble(8) OrElse ai.NormalizedQt < BinaryResources.GetDouble(8) Then Exit Sub
                    ai.SoilBehaviorIndex = Me.CalculateIC(ai.NormalizedQt, ai.FrictionRatioPercent) 'Eq. 3 a (Robertson 2010)
                    ' The loop stops once more than nIter passes have run, or when the new Ic is
                    ' within dICTolerance of the previous one. Otherwise the estimate is moved
                    ' toward the previous value by a resource factor and becomes the reference for
                    ' the next pass.
                    If i > nIter OrElse GeometryHelpers.VAL_IsWithinTolerance(IC, ai.SoilBehaviorIndex, dICTolerance) = True Then
                        Exit Do
                    Else
                        ai.SoilBehaviorIndex = ai.SoilBehaviorIndex + BinaryResources.GetDouble(17) * (IC - ai.SoilBehaviorIndex)
                        IC = ai.SoilBehaviorIndex
                        ' Above a resource Ic limit, Qt is rebuilt from the raw cone resistance
                        ' and pore pressure with Calculate_qt and a resource area ratio. The next
                        ' pass then normalises the corrected value.
                        If ai.SoilBehaviorIndex > BinaryResources.GetDouble(4156) Then ai.Qt = Calculate_qt(ai.ConeResistance, ai.PoreWaterPressure, BinaryResources.GetDouble(3296))
                    End If
                Loop
                If ai.SoilBehaviorIndex < BinaryResources.GetDouble(9) Then i = i
                Me.MeanIc = ai.SoilBehaviorIndex
                Dim AtmP As Double = BinaryResources.GetDouble(861)
                ' Atmospheric pressure is scaled into the project's unit system by the ratio of
                ' two MaterialTable SectionModulus entries, indexing that table with uc.UnitSystem
                ' minus 1. N60_SPT repeats this conversion, so the two must be kept in step.
                If uc.UnitSystem <> BinaryResources.GetInt(3) Then AtmP *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(uc.UnitSystem - 1).SectionModulus
                ' The first argument is Ic and is passed ByRef. When the point falls in class 1,
                ' returnCPTsoilType overwrites ai.SoilBehaviorIndex with a resource value. MeanIc,
                ' set just above, keeps the iterated value, while N60_SPT below receives the
                ' overwritten one.
                Me.SBTn = Me.returnCPTsoilType(ai.SoilBehaviorIndex, ai.NormalizedQt, ai.FrictionRatioPercent)
                Me.SBTnDescription = Me.ReturnCPTsoilDescriptions(Me.SBTn)
                If Me.SBTn < 0 Then i = i
                ai.FrictionRatio = Me.Calculate_Rf(ai.SleeveFriction, ai.Qt)
                ' The friction ratio is floored at a resource minimum before it reaches the
                ' logarithm in EstimateGammaSoil.
                Me.MeanGamma = Me.EstimateGammaSoil(Math.Max(ai.FrictionRatio, BinaryResources.GetDouble(241)), ai.Qt, AtmP, CorrelationPhi)
                ' Su and sensitivity are estimated only for zones below the resource bound or
                ' equal to GetInt(20). All other zones get the threshold value for both.
                If Me.SBTn < BinaryResources.GetInt(16) Or Me.SBTn = BinaryResources.GetInt(20) Then
                    Me.MeanSu = Me.EstimateSu(ai.Qt, γsat, CorrelationOCR, Sveff)
                    ai.SoilSensitivity = Me.EstimateSoilSensitivityIndex(ai.FrictionRatioPercent)
                Else
                    Me.MeanSu = BinaryResources.GetDouble(8)
                    ai.SoilSensitivity = BinaryResources.GetDouble(8)
                End If
                Dim SoilType As Integer = Me.ReturnGeneralSoilType(Me.SBTn)
                If Me.EndDepth > BinaryResources.GetDouble(697) Then
                    Me.MeanN60 = BinaryResources.GetDouble(8)
                End If
                Me.MeanN60 = CDbl(Me.N60_SPT(ai.Qt, ai.SoilBehaviorIndex, uc))
                ' N60 is floored at the threshold, so the SPT-based correlations below never
                ' receive a smaller value.
                If Me.MeanN60 < BinaryResources.GetDouble(8) Then
                    Me.MeanN60 = BinaryResources.GetDouble(8)
                End If
                Dim N1 As Double = EarthPressure.SPT_N1_60(SoilType, Me.MeanN60, Me.SVeffect, uc)
                Me.MeanPhi = Me.EstimateFR(Me.SBTn, ai.Qt, Sveff, γsat, Me.MeanN60, AtmP)
                Me.MeanOCR = Me.EstimateOCR(Me.SBTn, ai.NormalizedQt, N1, SoilType, Me.SVeffect, uc, Me.MeanPhi)
                Me.Ko = Me.EstimateKo(Me.SBTn, ai.NormalizedQt, Sveff, γsat, Me.MeanN60, AtmP, uc)
                ' A non-finite Ko, such as one from a zero effective stress in EstimateKo, falls
                ' back to a constant minus the sine of MeanFriction converted to radians.
                If Double.IsInfinity(Me.Ko) Or Double.IsNaN(Me.Ko) Then Me.Ko = BinaryResources.GetDouble(9) - Math.Sin(GeometryHelpers.ToRadians(Me.MeanFriction))
                Dim E As New SptAnalysis.BoringRecord
                ' Es comes from the SPT correlation in SptAnalysis.BoringRecord, using the general
                ' soil type and N60 rather than the cone readings directly.
                Me.MeanEs = E.SetElasticityFromSPT(SoilType, Me.MeanN60, uc)
            End If
        End Sub
        ''' <summary>
        ''' Adds the pore-pressure term u2 times (resource constant minus areaRatio) to qc.
        ''' Calculate_qc applies the same term with the opposite sign, so
        ''' Calculate_qc(Calculate_qt(qc, u2, a), u2, a) returns qc for any a.
        ''' </summary>
        Shared Function Calculate_qt(ByRef qc As Double, ByRef u2 As Double, Optional areaRatio As Double = 0.775) As Double
            Return qc + u2 * (BinaryResources.GetDouble(9) - areaRatio)
        End Function
        Shared Function Calculate_qc(ByRef qt As Double, ByRef u2 As Double, Optional areaRatio As Double = 0.775) As Double
            Return qt - u2 * (BinaryResources.GetDouble(9) - areaRatio)
        End Function
        ''' <summary>
        ''' Corrects sleeve friction for the end-area pore pressures, scaled by sleeveArea. A zero
        ''' sleeveArea gives Infinity or NaN rather than an exception, because the division is on
        ''' Doubles.
        ''' </summary>
        Function Calculate_ft(ByRef fs As Double, ByRef u2 As Double, ByRef u3 As Double, ByRef areaBottom As Double, ByRef areaTop As Double, ByRef sleeveArea As Double) As Double
            Return fs - (u2 * areaBottom - u3 * areaTop) / sleeveArea
        End Function
        ''' <summary>
        ''' Computes normalised cone resistance as (qt - sigmaV0) / sigmaV0Eff. When the effective
        ''' stress is at or below the threshold, the Double default of 0 is returned. Example: qt
        ''' 5000, sigmaV0 100 and sigmaV0Eff 50 give 98.
        ''' </summary>
        Function Calculate_Q_t(ByRef qt As Double, ByRef sigmaV0 As Double, ByRef sigmaV0Eff As Double) As Double  'Eq. 3 from Robertson 2010 
            Dim res As Double
            If sigmaV0Eff > BinaryResources.GetDouble(8) Then
                res = (qt - sigmaV0) / sigmaV0Eff
            End If
            Return res
        End Function
        ''' <summary>
        ''' Computes the friction ratio as FS over the net resistance qt - σvo, scaled by a resource
        ''' factor. It returns 0 unless σvo exceeds the threshold, and qt equal to σvo gives
        ''' Infinity or NaN from the Double division.
        ''' </summary>
        Function Calculate_FratioPercent(ByRef FS As Double, ByRef qt As Double, ByRef σvo As Double) As Double   'Eq. 4 from Robertson 2010 
            Dim res As Double
            If σvo > BinaryResources.GetDouble(8) Then
                res = FS / (qt - σvo) * BinaryResources.GetDouble(88)
            End If
            Return res
        End Function
        ''' <summary>
        ''' Computes the plain friction ratio on total qt, scaled by the same resource factor. It
        ''' returns 0 unless qt exceeds the threshold.
        ''' </summary>
        Function Calculate_Rf(ByRef FS As Double, ByRef qt As Double) As Double
            Dim res As Double
            If qt > BinaryResources.GetDouble(8) Then
                res = FS / qt * BinaryResources.GetDouble(88)
            End If
            Return res
        End Function
        ''' <summary>
        ''' Computes a factor as a resource constant times a resource base raised to a power of
        ''' indexValue. It multiplies that by a difference term in ratio and clamps the product
        ''' between two resource bounds. It is Shared and reads no layer state.
        ''' </summary>
        Shared Function K_correctionU2U1(ByRef indexValue As Double, ByVal ratio As Double) As Double
            Dim factor As Double = BinaryResources.GetDouble(2706) * BinaryResources.GetDouble(193) ^ (BinaryResources.GetDouble(4157) * indexValue ^ BinaryResources.GetDouble(2781))
            Dim term As Double = BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) + ratio * (BinaryResources.GetDouble(1648) + BinaryResources.GetDouble(3006) * (indexValue - BinaryResources.GetDouble(1665)) ^ BinaryResources.GetDouble(9) / BinaryResources.GetDouble(43))) - BinaryResources.GetDouble(193) ^ (BinaryResources.GetDouble(192) * ratio)
            Dim result As Double = factor * term
            result = Math.Min(Math.Max(BinaryResources.GetDouble(8), result), BinaryResources.GetDouble(9))
            Return result
        End Function
        ''' <summary>
        ''' Raises the sum of two powered log10 terms, one of Qtn and one of FrPercent, to a
        ''' resource exponent; offsets and exponents come from resources. Math.Log10 returns NaN or
        ''' negative infinity for non-positive inputs instead of throwing, so such inputs surface as
        ''' a non-finite Ic.
        ''' </summary>
        Function CalculateIC(ByRef Qtn As Double, ByRef FrPercent As Double) As Double  'both values are corrected (Robertson 2010)
            Dim res As Double
            Try
                res = (((BinaryResources.GetDouble(4158) - Math.Log10(Qtn)) ^ BinaryResources.GetDouble(11)) + ((Math.Log10(FrPercent) + BinaryResources.GetDouble(4159)) ^ BinaryResources.GetDouble(11))) ^ BinaryResources.GetDouble(17)
            Catch ex As Exception
                res = BinaryResources.GetDouble(3)
            End Try
            Return res
        End Function
        ''' <summary>
        ''' The first parameter receives Ic from both ProcessDataPoint and the two-argument
        ''' overload, and qT_MPa receives normalised Qt. Ic is first placed in one of six
        ''' non-overlapping resource bands. The class 1, 8 and 9 chart tests, tried in that order,
        ''' then override the band. A NaN Ic matches no band, so the result stays -1 unless a chart
        ''' test succeeds.
        ''' </summary>
        Function returnCPTsoilType(ByRef qT_kPa As Double, ByRef qT_MPa As Double, ByRef Fr_percent As Double) As Integer  'Robertson 2016
            Dim SBT As Integer = -1
            If qT_kPa > BinaryResources.GetDouble(2952) Then SBT = BinaryResources.GetInt(3)
            If qT_kPa <= BinaryResources.GetDouble(2952) And qT_kPa > BinaryResources.GetDouble(2749) Then SBT = BinaryResources.GetInt(2)
            If qT_kPa <= BinaryResources.GetDouble(2749) And qT_kPa > BinaryResources.GetDouble(104) Then SBT = BinaryResources.GetInt(15)
            If qT_kPa <= BinaryResources.GetDouble(104) And qT_kPa > BinaryResources.GetDouble(4156) Then SBT = BinaryResources.GetInt(16)
            If qT_kPa <= BinaryResources.GetDouble(4156) And qT_kPa > BinaryResources.GetDouble(1605) Then SBT = BinaryResources.GetInt(17)
            If qT_kPa <= BinaryResources.GetDouble(1605) Then SBT = BinaryResources.GetInt(18)
            Dim Class1Soil As Boolean = Me.BelongsToClass1Soil(qT_MPa, Fr_percent)
            If Class1Soil Then
                ' The parameter is ByRef, so this assignment also changes the caller's Ic
                ' variable.
                qT_kPa = BinaryResources.GetDouble(9)
                SBT = 1
            Else
                Dim Class8Soil As Boolean = Me.BelongsToClass8Soil(qT_MPa, Fr_percent)
                If Class8Soil Then
                    SBT = BinaryResources.GetInt(19)
                Else
                    Dim Class9Soil As Boolean = Me.BelongsToClass9Soil(qT_MPa, Fr_percent)
                    If Class9Soil Then SBT = BinaryResources.GetInt(20)
                End If
            End If
            Return SBT
        End Function
        ''' <summary>
        ''' Computes Ic from the two values and classifies with it. Ic is a local here, so the ByRef
        ''' write in the three-argument version stays inside this method.
        ''' </summary>
        Function returnCPTsoilType(ByRef qT_kPa As Double, ByRef Fr_percent As Double) As Integer
            Dim Ic As Double = Me.CalculateIC(qT_kPa, Fr_percent)
            Return Me.returnCPTsoilType(Ic, qT_kPa, Fr_percent)
        End Function
        ''' <summary>
        ''' Inside a rectangle bounded by resource limits on Fr and qt, the point is class 1 when dy
        ''' lies on or below a half-ellipse centred on resource coordinates. When the magnitude of
        ''' dx exceeds the axis, the square root of a negative number gives NaN, and the comparison
        ''' is false. No return type is declared, so a boxed Boolean is returned.
        ''' </summary>
        Public Function BelongsToClass1Soil(ByRef qt_MPa As Double, ByRef Fr_percent As Double)
            Dim ShearLine As Boolean = False
            ' Class 1 soil
            If Fr_percent < BinaryResources.GetDouble(52) And qt_MPa < BinaryResources.GetDouble(516) Then
                Dim dx As Double = Fr_percent - BinaryResources.GetDouble(16)
                Dim dy As Double = qt_MPa - BinaryResources.GetDouble(9)
                Dim axis As Double = BinaryResources.GetDouble(4160)
                Dim bound As Double = BinaryResources.GetDouble(1658) * Math.Sqrt(BinaryResources.GetDouble(9) - ((dx / axis) ^ BinaryResources.GetDouble(11)))
                If dy <= bound Then ShearLine = True
            End If
            Return ShearLine
        End Function
        ' Zones 8 and 9 of the chart (very stiff sand to clayey sand, and very stiff fine-grained
        ' soil; overconsolidated or cemented): above the boundary line of Robertson (2009),
        ' Q = 1 / (0.005 (Fr - 1) - 0.0003 (Fr - 1)^2 - 0.002), zone 8 for friction ratios of 1.5
        ' to 4.5 %, zone 9 from 4.5 % up.
        Public Function BelongsToClass8Soil(ByRef qt_MPa As Double, ByRef Fr_percent As Double) As Boolean
            If Fr_percent <= 1.5 OrElse Fr_percent >= 4.5 Then Return False
            Return qt_MPa > VeryStiffSoilBoundary(Fr_percent)
        End Function
        Public Function BelongsToClass9Soil(ByRef qt_MPa As Double, ByRef Fr_percent As Double) As Boolean
            If Fr_percent < 4.5 Then Return False
            Return qt_MPa > VeryStiffSoilBoundary(Fr_percent)
        End Function
        ''' <summary>
        ''' Returns the boundary Q for a friction ratio. Example: Fr 3 gives d = 0.01 - 0.0012 -
        ''' 0.002 = 0.0068, a boundary of about 147; Fr 1.5 gives d = 0.000425, about 2353. d is
        ''' positive only for Fr between about 1.41 and 17.26. Outside that range Double.MaxValue is
        ''' returned, so no qt lies above the line.
        ''' </summary>
        Private Function VeryStiffSoilBoundary(ByVal Fr_percent As Double) As Double
            Dim d As Double = 0.005 * (Fr_percent - 1.0) - 0.0003 * (Fr_percent - 1.0) ^ 2 - 0.002
            If d <= 0 Then Return Double.MaxValue
            Return 1.0 / d
        End Function
        ''' <summary>
        ''' Collapses zones into the general soil type. Zones 1 to 4 and 9 give 1, and zones 5 to 8
        ''' give 0. Any other value, including the unmatched -1, also gives 0.
        ''' </summary>
        Public Function ReturnGeneralSoilType(ByRef sbt As Integer) As Integer
            Dim res As Integer = 0
            Select Case sbt
                Case 1 To 4, 9
                    res = 1
                Case 5 To 8
                    res = 0
            End Select
            Return res
        End Function
        ''' <summary>
        ''' Interpolates a friction angle from qt against a table of qt points through
        ''' GeometryHelpers.Find_VALatX. The array length and several indices are resource integers,
        ''' and entries not assigned here stay 0. A failed lookup returns 0; with MIS_Limit the
        ''' result is capped at a resource maximum.
        ''' </summary>
        Function Return_FrictionAngle_FHWA(ByRef qt_MPa As Double, ByRef MIS_Limit As Boolean) As Double
            Dim res As Double
            Dim MIS(BinaryResources.GetInt(17) - 1) As Double
            Dim Phi(BinaryResources.GetInt(17) - 1) As Double
            MIS(0) = BinaryResources.GetDouble(8)
            Phi(0) = BinaryResources.GetDouble(8)
            MIS(1) = BinaryResources.GetDouble(85)
            Phi(1) = BinaryResources.GetDouble(1034)
            MIS(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(97)
            Phi(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(195)
            MIS(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(359)
            Phi(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(316)
            MIS(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(99)
            Phi(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(359)
            MIS(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(137)
            Phi(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(309)
            Dim val As Double
            If GeometryHelpers.Find_VALatX(MIS, Phi, qt_MPa, val, 0) = True Then
                res = val
                If MIS_Limit = True Then
                    res = Math.Min(res, BinaryResources.GetDouble(359))
                End If
            End If
            Return res
        End Function
        ''' <summary>
        ''' Unit weight is a linear combination of log10 RF and log10(qt / AtmP) plus a resource
        ''' constant, multiplied by GammaUnit. RF and qt must be positive for a finite result.
        ''' </summary>
        Function EstimateGammaSoil(ByRef RF As Double, ByRef qt_MPa As Double, ByRef AtmP As Double, ByRef GammaUnit As Double) As Double
            Return (BinaryResources.GetDouble(488) * Math.Log10(RF) + BinaryResources.GetDouble(489) * Math.Log10(qt_MPa / AtmP) + BinaryResources.GetDouble(4162)) * GammaUnit
        End Function
        ''' <summary>
        ''' Undrained strength is net cone resistance over the cone factor NT; an NT of 0 gives
        ''' Infinity or NaN.
        ''' </summary>
        Function EstimateSu(ByRef qt_MPa As Double, ByRef sigmavo_MPa As Double, ByRef NT As Double) As Double
            Return (qt_MPa - sigmavo_MPa) / NT
        End Function
        ''' <summary>
        ''' UnitGamma multiplies both numerator and denominator, so any non-zero finite UnitGamma
        ''' gives the three-argument result. A UnitGamma of 0 gives NaN.
        ''' </summary>
        Function EstimateSu(ByRef qt_MPa As Double, ByRef sigmavo_MPa As Double, ByRef NT As Double, ByRef UnitGamma As Double) As Double
            Return UnitGamma * (qt_MPa - sigmavo_MPa) / (UnitGamma * NT)
        End Function
        ''' <summary>
        ''' The angle is a resource constant plus a resource slope times log10 of net resistance
        ''' over the square root of effective stress times atmospheric pressure. qt equal to sigmavo
        ''' gives negative infinity, and qt below it gives NaN.
        ''' </summary>
        Function Estimate_FrictionMayne2006(ByRef qt As Double, ByRef sigmavo As Double, ByRef sigmavoEff As Double, ByRef AtmPressure As Double) As Double
            Return BinaryResources.GetDouble(1710) + BinaryResources.GetDouble(127) * Math.Log10((qt - sigmavo) / Math.Sqrt(sigmavoEff * AtmPressure))
        End Function
        ''' <summary>
        ''' When FR is not above the threshold, which includes an FR of zero, the resource default
        ''' is returned.
        ''' </summary>
        Function EstimateSoilSensitivityIndex(ByRef FR As Double) As Double
            Dim res As Double = BinaryResources.GetDouble(9)
            If FR > BinaryResources.GetDouble(8) Then res = BinaryResources.GetDouble(94) / FR
            Return res
        End Function
        ''' <summary>
        ''' The fraction of SuPeak is St over a resource constant, capped at another resource value.
        ''' With St from EstimateSoilSensitivityIndex the constant cancels, leaving SuPeak times the
        ''' smaller of 1/FR and the cap.
        ''' </summary>
        Function EstimateSuRemolded(ByRef St As Double, ByRef SuPeak As Double) As Double
            Return SuPeak * Math.Min(St / BinaryResources.GetDouble(94), BinaryResources.GetDouble(9))
        End Function
        ''' <summary>
        ''' Three resource zones use a power law in normalised Qt, clamped between two resource
        ''' bounds. All other zones use the SPT-based frictional-soil correlation with N1, capped at
        ''' a resource multiple of the Rankine passive coefficient for Phi. Phi must already be
        ''' estimated, which is why ProcessDataPoint calls EstimateFR first.
        ''' </summary>
        Function EstimateOCR(ByRef SBT As Integer, ByRef QT As Double, ByRef N1 As Double, ByRef SoilType As Integer, ByRef Sveff As Double, ByRef UC As ProjectInfoHelper.ProjectInfo2, ByRef Phi As Double) As Double
            Dim ocr As Double = BinaryResources.GetDouble(9)
            If SBT = BinaryResources.GetInt(2) Or SBT = BinaryResources.GetInt(15) Or SBT = BinaryResources.GetInt(20) Then
                ocr = BinaryResources.GetDouble(1) * QT ^ BinaryResources.GetDouble(50)
                ocr = Math.Max(ocr, BinaryResources.GetDouble(9))
                ocr = Math.Min(ocr, BinaryResources.GetDouble(690))
            Else
                ocr = EarthPressure.Estimate_OCR_FrictionalSoils_Mayne_SPT(N1, SoilType, Sveff)
                ocr = Math.Min(ocr, BinaryResources.GetDouble(234) * EarthPressure.Rankine_Kp(Phi, False))
            End If
            Return ocr
        End Function
        ''' <summary>
        ''' The zone offset is taken from a resource zone. Offsets 0, 1 and 6 divide a resource
        ''' multiple of (qt - Gamma) by SigmaVo. Offsets 2 to 5 build a temporary
        ''' EarthPressure.SoilLayer2 with a friction angle from Estimate_FrictionMayne2006, then
        ''' apply the SPT-based Ko correlation. Any other zone keeps the resource default.
        ''' </summary>
        Function EstimateKo(ByRef SBT As Integer, ByRef qt As Double, ByRef SigmaVo As Double, ByRef Gamma As Double, ByRef N60 As Double, ByRef AtmP As Double, ByRef UC As ProjectInfoHelper.ProjectInfo2) As Double
            Dim ko As Double = BinaryResources.GetDouble(17)
            Select Case SBT - BinaryResources.GetInt(2)
                Case 0, 1, 6
                    ko = BinaryResources.GetDouble(16) * (qt - Gamma) / SigmaVo
                Case 2 To 5
                    Dim soil As New EarthPressure.SoilLayer2(False)
                    soil.SoilType = 0
                    soil.FrictionAngle = Estimate_FrictionMayne2006(qt, Gamma, SigmaVo, AtmP)
                    If SBT = BinaryResources.GetInt(16) Then soil.SoilType = BinaryResources.GetInt(3)
                    ko = EarthPressure.Estimate_KoOCR_FrictionalSoils_Mayne_SPT(N60, soil.FrictionAngle, soil, SigmaVo, False, UC)
            End Select
            Return ko
        End Function
        ''' <summary>
        ''' The angle is the arctangent of a resource slope times (log10(qc / sigmav0) plus a
        ''' resource offset). It stays in radians when asrad is True and is scaled by a resource
        ''' factor otherwise.
        ''' </summary>
        Function EstimateFrSands(ByRef qc As Double, ByRef sigmav0 As Double, ByRef asrad As Boolean) As Double
            Dim val As Double = BinaryResources.GetDouble(4163) * (Math.Log10(qc / sigmav0) + BinaryResources.GetDouble(70))
            val = Math.Atan(val)
            If asrad = False Then val *= BinaryResources.GetDouble(194)
            Return val
        End Function
        ''' <summary>
        ''' The zone offset is taken from a resource zone. Offsets 0, 1, 2 and 7 get fixed resource
        ''' angles, and offsets 3 to 6 use Estimate_FrictionMayne2006. Any other zone returns 0.
        ''' </summary>
        Function EstimateFR(ByRef SBT As Integer, ByRef QT As Double, ByRef SOIL_SigmaV0Eff As Double, ByRef SOIL_gammaSat As Double, ByRef N60 As Double, ByRef AtmPressure As Double) As Double
            Dim res As Double
            Select Case SBT - BinaryResources.GetInt(3)
                Case 1, 2
                    res = BinaryResources.GetDouble(1048)
                Case 7
                    res = BinaryResources.GetDouble(367)
                Case 0
                    res = BinaryResources.GetDouble(95)
                Case 3 To 6
                    res = Estimate_FrictionMayne2006(QT, SOIL_gammaSat, SOIL_SigmaV0Eff, AtmPressure)
            End Select
            Return res
        End Function
        ''' <summary>
        ''' Divides qt by atmospheric pressure, converted as in ProcessDataPoint. It then divides by
        ''' a resource factor times (1 minus a capped Ic fraction) and caps the result at a resource
        ''' maximum. No return type is declared, so ProcessDataPoint converts the result with CDbl.
        ''' </summary>
        Function N60_SPT(ByRef qT_MPa As Double, ByRef SBTnIC As Double, ByRef uc As ProjectInfoHelper.ProjectInfo2)
            Dim AtmPressure As Double = BinaryResources.GetDouble(861)
            If uc.UnitSystem <> BinaryResources.GetInt(3) Then AtmPressure *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(uc.UnitSystem - 1).SectionModulus
            Return Math.Min(qT_MPa / AtmPressure / (BinaryResources.GetDouble(864) * (BinaryResources.GetDouble(9) - Math.Min(SBTnIC / BinaryResources.GetDouble(1005), BinaryResources.GetDouble(478)))), BinaryResources.GetDouble(619))
        End Function
        ''' <summary>
        ''' Returns text for SBTn 1 to 9. Any other value, such as the unmatched -1, gives an empty
        ''' string.
        ''' </summary>
        Function ReturnCPTsoilDescriptions(ByVal sbtn As Integer) As String
            Dim des As String = ""
            Select Case sbtn
                Case 1
                    des = "Very strong rocks"
                Case 2
                    des = "Strong rocks"
                Case 3
                    des = "Dense sands"
                Case 4
                    des = "Stiff sensitive clays"
                Case 5
                    des = "Silty sands - sand-silt mixture"
                Case 6
                    des = "Stiff fissured clays"
                Case 7
                    des = "Soft normally consolidated clays"
                Case 8
                    des = "Loose aged sands"
                Case 9
                    des = "Sensitive clays oc structure"
            End Select
            Return des
        End Function
        ''' <summary>
        ''' Returns a display colour for SBTn 1 to 9. Other values return the default Color, which
        ''' is Color.Empty.
        ''' </summary>
        Function ReturnColorBasedOnSBTn(ByRef sbt As Integer) As System.Drawing.Color
            Dim FColor As System.Drawing.Color
            Select Case sbt
                Case 1 ' red
                    FColor = System.Drawing.Color.Red
                Case 2  'light brown
                    FColor = System.Drawing.Color.BurlyWood
                Case 3
                    FColor = System.Drawing.Color.CornflowerBlue  'blue
                Case 4
                    FColor = System.Drawing.Color.Maroon
                Case 5
                    FColor = System.Drawing.Color.LightGreen
                Case 6
                    FColor = System.Drawing.Color.SandyBrown
                Case 7
                    FColor = System.Drawing.Color.Brown
                Case 8
                    FColor = System.Drawing.Color.Gray
                Case 9
                    FColor = System.Drawing.Color.LightGray
            End Select
            Return FColor
        End Function
        Sub ConvertUnit_CPTpoint(ByRef la As Double, ByRef lx As Double, ByRef fc As Double, ByRef ft As Double, ByRef ai As CptSample)
        End Sub
        ''' <summary>
        ''' Copies this layer's results into an EarthPressure.SoilLayer2. The name joins the
        ''' description, EndDepth rounded to a resource number of digits, and uc.Panel. Elasticity
        ''' and Pref are copied only when ElasticityFromSPT is True, and OCR values only when
        ''' OCRrange is True. Me.Correlations is read, so it must hold the processed sample before
        ''' the call.
        ''' </summary>
        Sub AdjustSoilProp(ByRef PropObj As EarthPressure.SoilLayer2, ByRef uc As ProjectInfoHelper.ProjectInfo2, Optional ByVal ONLYDRAINEDSOIL As Boolean = False, Optional ByVal ElasticityFromSPT As Boolean = True, Optional ByVal OCRrange As Boolean = True)
            PropObj.Name = Me.SBTnDescription & " Ztop " & Math.Round(Me.EndDepth, BinaryResources.GetInt(2)) & uc.Panel
            PropObj.SoilType = Me.ReturnGeneralSoilType(Me.SBTn)
            PropObj.IsUndrained = True
            PropObj.UnitWeightDry = Me.MeanGamma
            PropObj.UnitWeightTotal = Me.MeanGamma
            PropObj.FrictionAngle = Me.MeanPhi
            PropObj.ConstantVolumeFrictionAngle = PropObj.FrictionAngle
            PropObj.FRpeak = PropObj.FRpeak
            ' Cohesion is reset to the threshold value, so strength is carried by FrictionAngle
            ' and UndrainedShearStrength.
            PropObj.Cohesion = BinaryResources.GetDouble(8)
            PropObj.UndrainedShearStrength = Me.MeanSu
            PropObj.qC = Me.Correlations.Qt
            PropObj.qS = Me.Correlations.SleeveFriction
            If ElasticityFromSPT = True Then
                PropObj.ElasticModulus = Me.MeanEs
                PropObj.Pref = Me.SVeffect
            End If
            If OCRrange = True Then
                PropObj.OCR = Me.MeanOCR
                ' Soil type 1 gets a fixed resource value. Other types use the sine of the
                ' friction angle, converted by a resource ratio, and KoNormallyConsolidated is a
                ' constant minus that sine.
                If PropObj.SoilType = 1 Then
                    PropObj.NormalisedOcr = BinaryResources.GetDouble(155)
                Else
                    PropObj.NormalisedOcr = Math.Sin(PropObj.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                End If
                PropObj.KoNormallyConsolidated = BinaryResources.GetDouble(9) - Math.Sin(PropObj.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            End If
            ' ReturnGeneralSoilType only yields 0 or 1, so the branches for 2 to 4 apply only if
            ' SoilType comes from elsewhere. For type 0, the bands rise with friction angle, and
            ' each later If sets the value for its own band.
            Select Case PropObj.SoilType
                Case 1
                    PropObj.PoissonRatio = BinaryResources.GetDouble(23)
                Case 2
                    PropObj.PoissonRatio = BinaryResources.GetDouble(23)

                    If PropObj.FrictionAngle <= BinaryResources.GetDouble(195) Then
                        PropObj.PoissonRatio = BinaryResources.GetDouble(17)
                    End If
                Case 3
                    PropObj.PoissonRatio = BinaryResources.GetDouble(103)

                Case 4
                    PropObj.PoissonRatio = BinaryResources.GetDouble(5)
                Case 0
                    PropObj.PoissonRatio = BinaryResources.GetDouble(22)
                    If PropObj.FrictionAngle <= BinaryResources.GetDouble(135) Then
                        PropObj.PoissonRatio = BinaryResources.GetDouble(17)
                    End If
                    If PropObj.FrictionAngle > BinaryResources.GetDouble(135) And PropObj.FrictionAngle <= BinaryResources.GetDouble(325) Then
                        PropObj.PoissonRatio = BinaryResources.GetDouble(23)
                    End If
                    If PropObj.FrictionAngle > BinaryResources.GetDouble(325) And PropObj.FrictionAngle <= BinaryResources.GetDouble(359) Then
                        PropObj.PoissonRatio = BinaryResources.GetDouble(22)
                    End If
                    If PropObj.FrictionAngle > BinaryResources.GetDouble(359) Then
                        PropObj.PoissonRatio = BinaryResources.GetDouble(103)
                    End If
            End Select

            PropObj.nSPT = Me.MeanN60
            PropObj.RankineActiveCoefficient = EarthPressure.Rankine_Ka(PropObj.FrictionAngle, False)
            PropObj.ActiveCoefficientCv = PropObj.RankineActiveCoefficient
            PropObj.RankinePassiveCoefficient = EarthPressure.Rankine_Kp(PropObj.FrictionAngle, False)
            PropObj.PassiveCoefficientCv = PropObj.RankinePassiveCoefficient
            ' ShearStiffnessZ takes the value of EstimatePermeability for the sample's Ic and
            ' zone. ShearStiffnessX is that value times a resource factor.
            PropObj.ShearStiffnessZ = Me.EstimatePermeability(Me.Correlations.SoilBehaviorIndex, uc, Me.SBTn)
            PropObj.ShearStiffnessX = PropObj.ShearStiffnessZ * BinaryResources.GetDouble(43)
        End Sub
        ''' <summary>
        ''' Ic inside either of two resource bands uses a resource base raised to a linear
        ''' expression in Ic. The result is multiplied by a resource factor when uc.UnitSystem is
        ''' not 1. Any other Ic falls back to a fixed value per SBTn, multiplied by a resource
        ''' factor when UnitSystem is 1. An SBTn outside 1 to 9 gives 0.
        ''' </summary>
        Function EstimatePermeability(ByRef CPTk As Double, ByRef uc As ProjectInfoHelper.ProjectInfo2, ByRef SBTII As Integer) As Double
            Dim Estimatedk As Double
            If CPTk > BinaryResources.GetDouble(9) And CPTk <= BinaryResources.GetDouble(4164) Then
                Estimatedk = BinaryResources.GetDouble(4165) * BinaryResources.GetDouble(85) ^ (BinaryResources.GetDouble(4166) - BinaryResources.GetDouble(4167) * CPTk)
                If uc.UnitSystem <> 1 Then Estimatedk *= BinaryResources.GetDouble(448)
            ElseIf CPTk > BinaryResources.GetDouble(4164) And CPTk < BinaryResources.GetDouble(15) Then
                Estimatedk = BinaryResources.GetDouble(4165) * BinaryResources.GetDouble(85) ^ (BinaryResources.GetDouble(4168) - BinaryResources.GetDouble(3169) * CPTk)
                If uc.UnitSystem <> 1 Then Estimatedk *= BinaryResources.GetDouble(448)
            Else
                Select Case SBTII
                    Case 1
                        Estimatedk = BinaryResources.GetDouble(677)
                    Case 2
                        Estimatedk = BinaryResources.GetDouble(677)
                    Case 3
                        Estimatedk = BinaryResources.GetDouble(811)
                    Case 4
                        Estimatedk = BinaryResources.GetDouble(455)
                    Case 5
                        Estimatedk = BinaryResources.GetDouble(480)
                    Case 6
                        Estimatedk = BinaryResources.GetDouble(677)
                    Case 7
                        Estimatedk = BinaryResources.GetDouble(426)
                    Case 8
                        Estimatedk = BinaryResources.GetDouble(480)
                    Case 9
                        Estimatedk = BinaryResources.GetDouble(677)
                End Select
                If uc.UnitSystem = 1 Then Estimatedk *= BinaryResources.GetDouble(4165)
            End If
            Return Estimatedk
        End Function
    End Class
    ''' <summary>
    ''' Holds the readings and derived values of one CPT point. As a Structure it is copied on
    ''' assignment, so ProcessDataPoint takes it ByRef to write back Qt, NormalizedQt,
    ''' FrictionRatioPercent and the other outputs.
    ''' </summary>
    Public Structure CptSample
        Dim ConeResistance, SleeveFriction, Qt, PoreWaterPressure, FrictionRatio, NormalizedQt, SampleDepth, TotalStress, EffectiveStress, FrictionRatioPercent, SoilSensitivity, SoilBehaviorIndex As Double
    End Structure
End Module
