' Builds the parameter line that describes one soil layer for the PARATIE input file, together
' with summary text, and hands back the earth-pressure coefficients and friction angles it used.
' All the work is in PARATIE_ReturnClayString, where the output flag chooses between two paths.
' One path copies the layer's stored coefficients unchanged. The other derives factored design
' values from the SoilCodeCase factors: the friction angles are reduced through
' arctan(tan/factor), the Rankine coefficients are rescaled by a sine ratio or taken from
' EarthPressure.Kp_ButteeTable, and the result is scaled by the driving and resistance factors.
' Both paths set all eight ByRef outputs, so callers see the same values the line holds.
Imports System.Math

Partial Module SlopeStability

    ''' <summary>
    ''' Returns the layer line, and through ByRef sets KaCV, KaP, KpCV, KpP, FRcv and FRp to the
    ''' coefficients and angles behind it, and tf and sf to summary text. The code shown only reads
    ''' clay and paraset.
    ''' </summary>
    Public Function PARATIE_ReturnClayString(ByRef clay As EarthPressure.SoilLayer2,
                                          ByVal UseB As Integer,
                                          ByVal soilcase As SoilCodeDefaults.SoilCodeCase,
                                          ByVal output As Boolean,
                                          ByRef paraset As ProjectInfoHelper.ProjectInfo2,
                                          ByRef KaCV As Double,
                                          ByRef KaP As Double,
                                          ByRef KpCV As Double,
                                          ByRef KpP As Double,
                                          ByRef FRcv As Double,
                                          ByRef FRp As Double,
                                          ByRef tf As String,
                                          ByRef sf As String) As String
        'returna una string contenente i parametri di un terreno per il file di INPUT PROGRAMMA PARATIE
        'note: clay.Eu modulo di young è inserito senza alfa

        Dim output_string As String = ""
        ' UseUndrained is the first field after the line prefix in both paths. It is resource int
        ' 0 when the layer is undrained and resource int 1 otherwise.
        Dim UseUndrained As Integer = -1

        ' ConversionFactor divides UndrainedShearStrength wherever that value is written or used.
        ' It defaults to resource value 86 and becomes paraset.Offset once UseB reaches resource
        ' int 3. In Double arithmetic a zero divisor gives Infinity or NaN, not an exception.
        Dim ConversionFactor As Double = BinaryResources.GetDouble(86)
        If UseB >= BinaryResources.GetInt(3) Then
            ConversionFactor = paraset.Offset
        End If

        If clay.IsUndrained = True Then
            UseUndrained = BinaryResources.GetInt(0)
        Else
            UseUndrained = BinaryResources.GetInt(1)
        End If

        ' Unfactored path: every value written comes straight from the layer with no reduction or
        ' factor.
        If output = False Then
            output_string = output_string & TextDecoder.Decode("", 58309)

            output_string = output_string & TextDecoder.Decode("", 63588) &
                            CStr(Math.Round(clay.ConstantVolumeFrictionAngle, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61371) &
                            CStr(Math.Round(clay.ActiveCoefficientCv, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63467) &
                            CStr(Math.Round(clay.PassiveCoefficientCv, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59962) &
                            CStr(Math.Round(clay.FRpeak, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61855) &
                            CStr(Math.Round(clay.RankineActiveCoefficient, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58771) &
                            CStr(Math.Round(clay.RankinePassiveCoefficient, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63274) &
                            CStr(Math.Round(clay.UndrainedShearStrength / ConversionFactor, BinaryResources.GetInt(2)))

            ' Assembles the returned line: prefix, the undrained flag, then nine layer values,
            ' each after the same separator, ending with the terminator. The factored branch below
            ' writes its design values in this same field order, so a change to one should be
            ' matched in the other.
            output_string = TextDecoder.Decode("", 60291) & CStr(UseUndrained) &
                            TextDecoder.Decode("", 59821) & CStr(clay.ConstantVolumeFrictionAngle) &
                            TextDecoder.Decode("", 59821) & CStr(clay.ActiveCoefficientCv) &
                            TextDecoder.Decode("", 59821) & CStr(clay.PassiveCoefficientCv) &
                            TextDecoder.Decode("", 59821) & CStr(clay.FrictionAngle) &
                            TextDecoder.Decode("", 59821) & CStr(clay.RankineActiveCoefficient) &
                            TextDecoder.Decode("", 59821) & CStr(clay.RankinePassiveCoefficient) &
                            TextDecoder.Decode("", 59821) & CStr(clay.UndrainedShearStrength / ConversionFactor) &
                            TextDecoder.Decode("", 59821) & CStr(clay.Eu) &
                            TextDecoder.Decode("", 59821) & CStr(clay.Kwu) &
                            TextDecoder.Decode("", 61423)

            ' Callers get the unreduced layer coefficients and angles here. In the factored path
            ' these same outputs get the design values instead.
            KaCV = clay.ActiveCoefficientCv
            KaP = clay.RankineActiveCoefficient
            KpCV = clay.PassiveCoefficientCv
            KpP = clay.RankinePassiveCoefficient
            FRcv = clay.ConstantVolumeFrictionAngle
            FRp = clay.FRpeak

            tf = TextDecoder.Decode("", 61888)
            sf = TextDecoder.Decode("", 63282)

        Else
            ' The three multipliers start at resource value 9 and are reassigned from the soil
            ' case before any of them is used.
            Dim DmoltG As Double = BinaryResources.GetDouble(9)
            Dim DmoltRES As Double = BinaryResources.GetDouble(9)
            Dim DmoltDriveEarth As Double = BinaryResources.GetDouble(9)

            Dim output_stringb As String
            Dim tf_string As String
            Dim sf_string As String

            Dim SuFs As Double
            Dim deltaFoS As Double

            Dim angGamma_peak As Double
            Dim angGamma_cv As Double
            Dim Kp As Double

            Dim deltaRED As Double
            Dim FR_CV As Double
            Dim FR_peak As Double
            Dim FR_Su As Double
            Dim Ka_peak As Double
            Dim Kp_CV As Double
            Dim ButteeList1 As Double
            Dim ButteeList2 As Double
            Dim ButteeList1IsAni As Boolean
            Dim ButteeList2IsAni As Boolean


            ' deltaFoS is the partial factor that reduces both friction angles, and SuFs divides
            ' the undrained strength.
            deltaFoS = soilcase.F_Fr
            SuFs = soilcase.F_Su
            angGamma_peak = soilcase.F_gDSTAB
            angGamma_cv = soilcase.F_gSTAB
            ' Each friction angle is scaled by the ratio of resource values 10 and 90 before it
            ' goes to Sin, Tan and Atan, which work in radians.
            FR_CV = clay.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            FR_peak = clay.FRpeak * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ' FR_Su is the design undrained strength, Su / SuFs / ConversionFactor, and it
            ' replaces Su in the design line. Next, deltaRED = Atan(Tan(FR_peak)/deltaFoS),
            ' converted back by the inverse ratio. With deltaFoS = 1, Atan(Tan(x)) returns x
            ' inside the principal range, so deltaRED is just FRpeak rounded.
            FR_Su = clay.UndrainedShearStrength / SuFs / ConversionFactor

            'calcolo delta ridotto ad un valore arctan
            deltaRED = Round(Math.Atan(Tan(FR_peak) / deltaFoS) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2))

            SuFs = soilcase.F_Su

            ' When the case uses the global multiplier, the driving factor and DmoltG are replaced
            ' by resource value 9. The case factors are then only reported in the summary text and
            ' not applied per coefficient.
            DmoltDriveEarth = soilcase.F_DriveEarth
            DmoltRES = soilcase.F_RES
            DmoltG = soilcase.F_RES
            If soilcase.UseGlobalMultiplierInParatie = True Then
                DmoltDriveEarth = BinaryResources.GetDouble(9)
                DmoltG = BinaryResources.GetDouble(9)
            End If

            ' DmoltRES is always resource value 9 divided by F_RES, whatever the global-multiplier
            ' setting.
            DmoltRES = BinaryResources.GetDouble(9) / soilcase.F_RES
            angGamma_cv = soilcase.F_gSTAB
            Dim douF_LV As Double = soilcase.F_LV
            Dim douF_LP As Double = soilcase.F_LP
            Dim douF_EQ As Double = soilcase.F_EQ
            Dim douF_ANCH_T As Double = soilcase.F_ANCH_T
            Dim douF_ANCH_P As Double = soilcase.F_ANCH_P


            ' The sf summary lists the Su and friction factors, rounded and then unrounded, then
            ' the driving and resistance factors. Last come the layer's characteristic values,
            ' rounded to resource int 2 digits.
            sf_string = TextDecoder.Decode("", 61330) & CStr(Math.Round(SuFs, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61423)
            sf_string = sf_string & TextDecoder.Decode("", 57462) & CStr(Math.Round(deltaFoS, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 57485)
            sf_string = sf_string & TextDecoder.Decode("", 59606) & CStr(deltaFoS) & TextDecoder.Decode("", 58241) & CStr(SuFs) & TextDecoder.Decode("", 61423)
            sf_string = sf_string & TextDecoder.Decode("", 62417) & CStr(Math.Round(soilcase.F_DriveEarth, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59295) & CStr(Math.Round(soilcase.F_RES, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61423)

            sf_string = sf_string & TextDecoder.Decode("", 60637) &
                            CStr(Math.Round(clay.ConstantVolumeFrictionAngle, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61371) &
                            CStr(Math.Round(clay.ActiveCoefficientCv, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63467) &
                            CStr(Math.Round(clay.PassiveCoefficientCv, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59962) &
                            CStr(Math.Round(clay.FRpeak, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61855) &
                            CStr(Math.Round(clay.RankineActiveCoefficient, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58771) &
                            CStr(Math.Round(clay.RankinePassiveCoefficient, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63274) &
                            CStr(Math.Round(clay.UndrainedShearStrength / ConversionFactor, BinaryResources.GetInt(2)))

            ' Adds the global-multiplier text to sf_string only when the case uses that option.
            If soilcase.UseGlobalMultiplierInParatie = True Then
                sf_string = sf_string & TextDecoder.Decode("", 60861)
                output_stringb = sf_string & TextDecoder.Decode("", 59671) & CStr(Math.Round(DmoltDriveEarth, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61006) & CStr(Math.Round(DmoltRES, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61423)
            End If

            ' FR_peak_MOLTG is the characteristic peak angle, rounded. deltaRED_MOLTG is the
            ' reduced angle converted into the trig unit and rounded to resource int 2 digits.
            Dim FR_peak_MOLTG As Double = Math.Round(clay.FRpeak, BinaryResources.GetInt(2))
            Dim deltaRED_MOLTG As Double = Math.Round((deltaRED * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)), BinaryResources.GetInt(2))

            ' The ShowSearchBar setting picks how the passive coefficients are found. When it is
            ' off, the Rankine coefficient is rescaled by formula; when it is on, the value comes
            ' from the Kp_ButteeTable lookup.
            If Not UnitConversions.ShowSearchBar Then
                ' The factor is the (a+sinφ)/(a−sinφ) expression at the reduced angle divided by
                ' the same expression at the peak angle. Multiplying the stored Rankine passive
                ' coefficient by it moves that coefficient to the reduced angle. If the two angles
                ' are equal, the ratio is exactly 1 whatever a is.
                angGamma_peak = Round((BinaryResources.GetDouble(9) + Sin(deltaRED_MOLTG)) / (BinaryResources.GetDouble(9) - Sin(deltaRED_MOLTG)) / ((BinaryResources.GetDouble(9) + Sin(FR_peak)) / (BinaryResources.GetDouble(9) - Sin(FR_peak))), BinaryResources.GetInt(15))

                Kp = clay.RankinePassiveCoefficient * angGamma_peak
                ' Passive resistance is scaled by resource value 9 over DmoltG, so a larger factor
                ' lowers Kp.
                Kp *= BinaryResources.GetDouble(9) / DmoltG

                tf_string = TextDecoder.Decode("", 63420) & CStr(deltaRED_MOLTG) &
                            TextDecoder.Decode("", 57915) & CStr(FR_peak_MOLTG) &
                            TextDecoder.Decode("", 60251) & CStr(Math.Round(Kp, BinaryResources.GetInt(2))) &
                            TextDecoder.Decode("", 61423)

            Else

                ' In the table path, Kp is the looked-up value itself, not a rescaled Rankine
                ' coefficient. It then gets the same DmoltG scaling.
                ButteeList1 = BinaryResources.GetDouble(8)
                ButteeList2 = BinaryResources.GetDouble(8)

                ButteeList1IsAni = BinaryResources.GetInt(0) <> 0
                ButteeList2IsAni = BinaryResources.GetInt(0) <> 0
                angGamma_peak = EarthPressure.Kp_ButteeTable(ButteeList1, ButteeList2, deltaRED_MOLTG, ButteeList1IsAni, ButteeList2IsAni)


                Kp = angGamma_peak
                Kp *= BinaryResources.GetDouble(9) / DmoltG

                tf_string = TextDecoder.Decode("", 59422) & CStr(deltaRED_MOLTG) & TextDecoder.Decode("", 61954) & CStr(Math.Round(Kp, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61423)
            End If

            ' Kp is rounded to resource int 15 digits before it is written out and returned.
            Kp = Math.Round(Kp, BinaryResources.GetInt(15))

            ' The active ratio is the inverse (a−sin)/(a+sin) form. So the reduced angle raises
            ' Ka, and DmoltDriveEarth multiplies it instead of dividing it.
            angGamma_peak = (BinaryResources.GetDouble(9) - Sin(deltaRED_MOLTG)) / (BinaryResources.GetDouble(9) + Sin(deltaRED_MOLTG)) / ((BinaryResources.GetDouble(9) - Sin(FR_peak)) / (BinaryResources.GetDouble(9) + Sin(FR_peak)))
            Ka_peak = Math.Round((clay.RankineActiveCoefficient * angGamma_peak * DmoltDriveEarth), BinaryResources.GetInt(15))

            tf_string = tf_string & TextDecoder.Decode("", 57556) & CStr(deltaRED) & TextDecoder.Decode("", 59747) & CStr(FR_peak_MOLTG) & TextDecoder.Decode("", 60251) & CStr(Math.Round(Ka_peak, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61423)

            FR_CV = clay.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            ' The constant-volume angle is reduced the same way as the peak angle. FR_CVRED is in
            ' the layer's unit and FR_CVRED_MOLTG is in the trig unit.
            Dim FR_CVRED As Double = Math.Round(Atan((Tan(clay.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / deltaFoS)) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2))
            Dim FR_CVRED_MOLTG As Double = Math.Round((FR_CVRED * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)), BinaryResources.GetInt(2))

            ' The same method choice as for the peak Kp, here applied to the constant-volume
            ' passive coefficient.
            If Not UnitConversions.ShowSearchBar Then
                angGamma_cv = (BinaryResources.GetDouble(9) + Sin(FR_CVRED_MOLTG)) / (BinaryResources.GetDouble(9) - Sin(FR_CVRED_MOLTG)) / ((BinaryResources.GetDouble(9) + Sin(FR_CV)) / (BinaryResources.GetDouble(9) - Sin(FR_CV)))
                Kp_CV = clay.PassiveCoefficientCv * Math.Round(angGamma_cv, BinaryResources.GetInt(15))
                Kp_CV *= BinaryResources.GetDouble(9) / DmoltG

                tf_string = tf_string & TextDecoder.Decode("", 63713) & CStr(FR_CVRED) &
                            TextDecoder.Decode("", 57915) & CStr(clay.ConstantVolumeFrictionAngle) &
                            TextDecoder.Decode("", 60251) & CStr(Math.Round(Kp_CV, BinaryResources.GetInt(2))) &
                            TextDecoder.Decode("", 61423)

            Else
                ButteeList1 = BinaryResources.GetDouble(8)
                ButteeList2 = BinaryResources.GetDouble(8)
                ButteeList1IsAni = BinaryResources.GetInt(0) <> 0
                ButteeList2IsAni = BinaryResources.GetInt(0) <> 0
                angGamma_cv = EarthPressure.Kp_ButteeTable(FR_CVRED, ButteeList1, ButteeList2, ButteeList1IsAni, ButteeList2IsAni)
                Kp_CV = angGamma_cv
                Kp_CV *= BinaryResources.GetDouble(9) / DmoltG
                tf_string = tf_string & TextDecoder.Decode("", 61431) & CStr(FR_CVRED_MOLTG) & TextDecoder.Decode("", 61954) & CStr(Math.Round(Kp_CV, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61423)
            End If

            ' Kp_CV gets the same rounding as Kp, so the line and the ByRef output match.
            Kp_CV = Math.Round(Kp_CV, BinaryResources.GetInt(15))

            ' FRcv and FRp receive the reduced angles, not the layer's characteristic ones.
            FRcv = FR_CVRED
            FRp = deltaRED

            ' The active constant-volume coefficient is rescaled by the inverse sine ratio and
            ' multiplied by the driving factor, mirroring Ka_peak.
            angGamma_cv = (BinaryResources.GetDouble(9) - Sin(FR_CVRED_MOLTG)) / (BinaryResources.GetDouble(9) + Sin(FR_CVRED_MOLTG)) / ((BinaryResources.GetDouble(9) - Sin(FR_CV)) / (BinaryResources.GetDouble(9) + Sin(FR_CV)))
            Dim Ka_CVRED As Double = clay.ActiveCoefficientCv * angGamma_cv * DmoltDriveEarth
            Ka_CVRED = Math.Round(Ka_CVRED, BinaryResources.GetInt(15))

            tf_string = tf_string & TextDecoder.Decode("", 57402) & CStr(deltaRED_MOLTG) & TextDecoder.Decode("", 59747) & CStr(FR_peak_MOLTG) & TextDecoder.Decode("", 60251) & CStr(Math.Round(Ka_peak, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61423)

            ' The ByRef outputs are set to the same rounded design values that go into the line.
            tf = tf_string
            sf = sf_string
            KaCV = Ka_CVRED
            KaP = Ka_peak
            KpCV = Kp_CV
            KpP = Kp

            ' Writes the design line in the unfactored field order: flag, reduced constant-volume
            ' angle, Ka and Kp at constant volume, reduced peak angle, peak Ka and Kp, then
            ' factored Su, Eu and Kwu.
            output_string = output_string & TextDecoder.Decode("", 60291) & CStr(UseUndrained) &
                            TextDecoder.Decode("", 59821) & CStr(FR_CVRED) &
                            TextDecoder.Decode("", 59821) & CStr(Math.Round(Ka_CVRED, BinaryResources.GetInt(15))) &
                            TextDecoder.Decode("", 59821) & CStr(Kp_CV) &
                            TextDecoder.Decode("", 59821) & CStr(deltaRED) &
                            TextDecoder.Decode("", 59821) & CStr(Ka_peak) &
                            TextDecoder.Decode("", 59821) & CStr(Math.Round(Kp, BinaryResources.GetInt(15))) &
                            TextDecoder.Decode("", 59821) & CStr(FR_Su) &
                            TextDecoder.Decode("", 59821) & CStr(clay.Eu) &
                            TextDecoder.Decode("", 59821) & CStr(clay.Kwu) &
                            TextDecoder.Decode("", 61423)

        End If

        ' Returns the line assembled by whichever path ran.
        PARATIE_ReturnClayString = output_string
    End Function

End Module
