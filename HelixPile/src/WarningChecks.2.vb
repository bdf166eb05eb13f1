' Checks one soil layer's input values against a catalogue of standard warnings and appends a
' warning for each value the catalogue flags. Each check follows the same pattern: an index from
' BinaryResources picks a catalogue entry in Warning1, that entry's CompareToValue judges the
' value, and AddFromStandardWarning records a hit in the Warning list with the layer label. Which
' properties are tested depends on SoilType and on the WarningDream and WarningRec flags. With
' WarningRec set, Rankine earth-pressure coefficients are recomputed from the layer's friction
' angles and compared with the stored ones. The recomputed value is then written into ValueRec on
' the warning just added.
Partial Module WarningChecks

    ''' <summary>
    ''' Appends warnings for layer sf to Warning, using Warning1 as the catalogue of standard
    ''' warnings, which is only read by index here. The checks run in a fixed sequence: strength
    ''' values, then unit weights, then Rankine coefficients. The sequence ends early only on the
    ''' Exit Sub in the Rankine part.
    ''' </summary>
    Public Sub Warnings_Soil(ByRef sf As EarthPressure.SoilLayer2, ByRef Warning As List(Of WarningItem), ByRef Warning1 As List(Of WarningItem), ByRef WarningDream As Boolean, ByRef WarningRec As Boolean, ByRef No As Integer, ByRef Row As Integer)
        Dim j As Integer = -1
        ' The bracketed layer name (a layer named Clay A gives "[Clay A]") is passed both as the
        ' description and as the last argument of every AddFromStandardWarning call. VB is
        ' case-insensitive, so the later uses of Str refer to this variable.
        Dim str As String = "[" & sf.Name & "]"
        Dim index1 As Integer = Warning.Count - 1
        Dim d As Double

        Dim Description As String

        ' Soil type 1 takes the Else branch, which has its own catalogue entries and the
        ' flag-gated checks. Every other type takes this branch.
        If sf.SoilType <> 1 Then
            d = sf.FrictionAngle

            ' The check pattern repeats throughout this method: the index names a catalogue entry,
            ' and only if that entry's CompareToValue accepts d is the warning recorded.
            j = BinaryResources.GetInt(72)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            ' The same friction angle is tested against a second catalogue entry, so one angle can
            ' produce two separate warnings.
            d = sf.FrictionAngle

            j = BinaryResources.GetInt(73)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If
            ' Cohesion is not checked for the soil type equal to BinaryResources.GetInt(16).
            If sf.SoilType <> BinaryResources.GetInt(16) Then
                d = sf.Cohesion

                j = BinaryResources.GetInt(43)
                If Warning1(j).CompareToValue(Warning1(j), d) Then
                    Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
                End If
            End If
        Else
            d = sf.FrictionAngle

            j = BinaryResources.GetInt(74)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.FrictionAngle

            j = BinaryResources.GetInt(75)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            ' The minimum value MinSh is only checked when the caller sets WarningDream.
            If WarningDream Then
                d = sf.MinSh

                j = BinaryResources.GetInt(263)
                If Warning1(j).CompareToValue(Warning1(j), d) Then
                    Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
                End If
            End If

            ' With WarningRec, the constant-volume and peak angles are run through the same two
            ' catalogue entries used for FrictionAngle above. Each angle can therefore add its own
            ' warning, carrying its own value in d.
            If WarningRec Then
                d = sf.ConstantVolumeFrictionAngle

                j = BinaryResources.GetInt(74)
                If Warning1(j).CompareToValue(Warning1(j), d) Then
                    Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
                End If

                d = sf.ConstantVolumeFrictionAngle

                j = BinaryResources.GetInt(75)
                If Warning1(j).CompareToValue(Warning1(j), d) Then
                    Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
                End If

                d = sf.FRpeak

                j = BinaryResources.GetInt(74)
                If Warning1(j).CompareToValue(Warning1(j), d) Then
                    Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
                End If

                d = sf.FRpeak

                j = BinaryResources.GetInt(75)
                If Warning1(j).CompareToValue(Warning1(j), d) Then
                    Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
                End If

                ' This warning is added directly with no CompareToValue test. It fires whenever
                ' the constant-volume angle is below the peak angle.
                If sf.ConstantVolumeFrictionAngle < sf.FRpeak Then

                    j = BinaryResources.GetInt(76)
                    d = sf.ConstantVolumeFrictionAngle
                    ' With FRcv 30 and FRpeak 34 on layer [Sand], the description becomes "[Sand]
                    ' FRcv 30 < FRpeak 34 )". It is passed in place of the plain label.
                    Description = Str & " FRcv " & sf.ConstantVolumeFrictionAngle & " < " & "FRpeak " & sf.FRpeak & " )"
                    Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Description, d, Str)
                End If

                d = sf.Cohesion

                j = BinaryResources.GetInt(43)

                ' Cohesion here is compared directly with the threshold
                ' BinaryResources.GetDouble(8) instead of going through the entry's
                ' CompareToValue.
                If sf.Cohesion > BinaryResources.GetDouble(8) Then
                    Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)

                    ' Warning(Warning.Count - 1) is taken to be the entry that
                    ' AddFromStandardWarning just appended. Its Description and Subject are both
                    ' overwritten with a fixed Persian-language message that is prefixed by the
                    ' layer label.
                    Warning(Warning.Count - 1).Description = " " & Str & " کشش مجاز محاسبه شده تنها برای یک بار گسیختگی می باشد بنابراین ارائه توصیف مقدماتی آن صرفا جهت بررسی می باشد"
                    Warning(Warning.Count - 1).Subject = " " & Str & " کشش مجاز محاسبه شده تنها برای یک بار گسیختگی می باشد بنابراین ارائه توصیف مقدماتی آن صرفا جهت بررسی می باشد"
                End If
            End If

            ' Undrained shear strength is checked for every type-1 layer, whatever the flags. Both
            ' checks use the same catalogue index, so they apply the same test twice.
            d = sf.UndrainedShearStrength

            j = BinaryResources.GetInt(78)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.UndrainedShearStrength

            j = BinaryResources.GetInt(78)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

        End If

        ' Unit-weight checks are chosen by matching SoilType against four values: 0, 1,
        ' BinaryResources.GetInt(3) and BinaryResources.GetInt(16). Each block tests total and dry
        ' unit weight against its own four catalogue entries. A type matching none of the four
        ' gets no unit-weight checks.
        If sf.SoilType = 0 Then
            d = sf.UnitWeightTotal

            j = BinaryResources.GetInt(80)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.UnitWeightDry

            j = BinaryResources.GetInt(81)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.UnitWeightTotal

            j = BinaryResources.GetInt(82)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.UnitWeightDry

            j = BinaryResources.GetInt(256)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

        End If

        If sf.SoilType = 1 Then
            d = sf.UnitWeightTotal

            j = BinaryResources.GetInt(257)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.UnitWeightDry

            j = BinaryResources.GetInt(37)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.UnitWeightTotal

            j = BinaryResources.GetInt(39)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.UnitWeightDry

            j = BinaryResources.GetInt(172)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If
        End If

        ' The type value compared here comes from BinaryResources, not from a literal.
        If sf.SoilType = BinaryResources.GetInt(3) Then
            d = sf.UnitWeightTotal

            j = BinaryResources.GetInt(258)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.UnitWeightDry

            j = BinaryResources.GetInt(259)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If


            d = sf.UnitWeightTotal

            j = BinaryResources.GetInt(260)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.UnitWeightDry

            j = BinaryResources.GetInt(173)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If
        End If

        If sf.SoilType = BinaryResources.GetInt(16) Then
            d = sf.UnitWeightTotal

            j = BinaryResources.GetInt(261)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.UnitWeightDry

            j = BinaryResources.GetInt(174)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.UnitWeightTotal

            j = BinaryResources.GetInt(262)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If

            d = sf.UnitWeightDry

            j = BinaryResources.GetInt(54)
            If Warning1(j).CompareToValue(Warning1(j), d) Then
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, d, Str)
            End If
        End If

        ' Stored Rankine coefficients are recomputed from the layer's friction angles. A warning
        ' is raised when the stored and recomputed coefficients differ after rounding.
        If WarningRec Then
            Dim Kp As Double
            Dim Ka As Double
            If sf.SoilType <> 1 Then
                Kp = EarthPressure.Rankine_Kp(sf.FrictionAngle, False)
                Ka = EarthPressure.Rankine_Ka(sf.FrictionAngle, False)
                ' Both sides are rounded to BinaryResources.GetInt(2) digits before comparing. A
                ' stored coefficient that differs from the recomputed one only beyond that
                ' precision raises nothing.
                If Math.Round(Kp, BinaryResources.GetInt(2)) <> Math.Round(sf.RankinePassiveCoefficient, BinaryResources.GetInt(2)) Then
                    j = BinaryResources.GetInt(379)
                    ' The stored coefficient is recorded as the warning value. The next line puts
                    ' the rounded recomputed coefficient in ValueRec, again relying on the new
                    ' warning being last in the list.
                    Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, sf.RankinePassiveCoefficient, Str)
                    Warning(Warning.Count - 1).ValueRec = CStr(Math.Round(Kp, BinaryResources.GetInt(2)))
                End If
                If Math.Round(Ka, BinaryResources.GetInt(2)) <> Math.Round(sf.RankineActiveCoefficient, BinaryResources.GetInt(2)) Then
                    j = BinaryResources.GetInt(396)
                    Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, sf.RankineActiveCoefficient, Str)
                    Warning(Warning.Count - 1).ValueRec = CStr(Math.Round(Ka, BinaryResources.GetInt(2)))
                End If
                ' Layers other than type 1 stop here, so only type-1 layers reach the peak and
                ' constant-volume coefficient checks below.
                Exit Sub
            End If

            ' For type 1, the ordinary passive and active coefficients are checked against values
            ' recomputed from the peak angle FRpeak rather than from FrictionAngle.
            Kp = EarthPressure.Rankine_Kp(sf.FRpeak, False)
            Ka = EarthPressure.Rankine_Ka(sf.FRpeak, False)
            If Math.Round(Kp, BinaryResources.GetInt(2)) <> Math.Round(sf.RankinePassiveCoefficient, BinaryResources.GetInt(2)) Then
                j = BinaryResources.GetInt(379)
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, sf.RankinePassiveCoefficient, Str)
                Warning(Warning.Count - 1).ValueRec = CStr(Math.Round(Kp, BinaryResources.GetInt(2)))
            End If
            If Math.Round(Ka, BinaryResources.GetInt(2)) <> Math.Round(sf.RankineActiveCoefficient, BinaryResources.GetInt(2)) Then
                j = BinaryResources.GetInt(396)
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, sf.RankineActiveCoefficient, Str)
                Warning(Warning.Count - 1).ValueRec = CStr(Math.Round(Ka, BinaryResources.GetInt(2)))
            End If
            ' The constant-volume angle is checked against the separate Cv coefficients. These use
            ' their own catalogue entries, so a mismatch here is reported apart from the
            ' peak-angle mismatches above.
            Kp = EarthPressure.Rankine_Kp(sf.ConstantVolumeFrictionAngle, False)
            Ka = EarthPressure.Rankine_Ka(sf.ConstantVolumeFrictionAngle, False)
            If Math.Round(Kp, BinaryResources.GetInt(2)) <> Math.Round(sf.PassiveCoefficientCv, BinaryResources.GetInt(2)) Then
                j = BinaryResources.GetInt(363)
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, sf.PassiveCoefficientCv, Str)
                Warning(Warning.Count - 1).ValueRec = CStr(Math.Round(Kp, BinaryResources.GetInt(2)))
            End If

            If Math.Round(Ka, BinaryResources.GetInt(2)) <> Math.Round(sf.ActiveCoefficientCv, BinaryResources.GetInt(2)) Then
                j = BinaryResources.GetInt(376)
                Warning1(j).AddFromStandardWarning(Warning, Warning1(j), No, -1, -1, Row, Str, sf.ActiveCoefficientCv, Str)
                Warning(Warning.Count - 1).ValueRec = CStr(Math.Round(Ka, BinaryResources.GetInt(2)))
            End If

        End If

    End Sub

End Module
