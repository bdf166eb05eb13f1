' Computes a horizontal pressure value at depth h for soil entry i and returns it. Along the way
' it appends a running text trace to SoilFormula_Text and, when IsFormula is set, adds formula
' lines to ReportDoc. A cohesion and void-ratio test picks the working path. On that path, a
' depth-to-cohesion ratio chooses between the plain product pv_Above * y and a cohesion-reduced
' expression, and the chosen pv is spread over depth as a ramp near the top, a constant middle
' and, in the first case, a taper toward ylast. The result is then scaled by layernumber_Last and
' floored before being returned. Among the ByRef parameters only SoilFormula_Text is reassigned
' here, and ReportDoc changes only through its Add_ calls, so a builder must be passed whenever
' IsFormula is true.
Partial Module SoilSpringSetup
    '计算墙体上支撑产生的水平荷载
    Function PpeckFHWA(ByRef CalculatePara As SoilMath.SoilData2, ByVal i As Integer, ByVal y As Double, ByVal h As Double, ByVal ylast As Double, ByVal zb As Double, ByRef zb_last As Double, ByRef Continue_calBelowBottom As Boolean, ByRef SoilFormula_Text As String, ByRef SoilFormula_XML As String, ByRef layernumber_Last As Double, ByRef layernumber As Double, ByRef IsFormula As Boolean, ByRef ReportDoc As FormulaFormatting.FractionBuilder, ByRef MaxLayerP_WithDesignElevation As Double, ByRef MaxLayerP_WithMaxD As Double, ByRef MaxLayerP_WithDesignElevation_PilePosition As Double, ByRef Formula_VariableList As List(Of EarthPressure.SoilLayer2), ByRef Label_FunctionCharacter As ProjectInfoHelper.ProjectInfo2, ByVal positionb As Double, ByVal Patternforpiletipfixed As Integer) As Double
        ' pv_Current holds the slope (pressure per unit depth) of whichever ramp zone h falls in;
        ' it is set only inside those zones.
        Dim pv_Current As Double
        ' ph starts at BinaryResources.GetDouble(8), which is also the floor applied at the end,
        ' so any path that skips every assignment returns that value.
        Dim ph As Double = BinaryResources.GetDouble(8)
        ' pv_Above takes zb_last and multiplies y in both branches: once to form pv directly, and
        ' once as the lower bound on the cohesion-reduced pv.
        Dim pv_Above As Double = zb_last
        Dim pve As Double
        Dim pv As Double
        Dim textParts() As String

        ' The AndAlso keeps Formula_VariableList from being indexed through SoilIndex(i) when
        ' ylast equals the GetDouble(8) value. Failing either test skips all text and report
        ' output and returns that value.
        If (ylast <> BinaryResources.GetDouble(8) AndAlso Formula_VariableList(CalculatePara.SoilIndex(i)).SoilType <> BinaryResources.GetInt(16)) Then
            ' Both sides of And are evaluated. When this test fails, ph keeps its initial value,
            ' no text is appended, and only the clamp and return below run.
            If (CalculatePara.Cohesion(i) > BinaryResources.GetDouble(8) And CalculatePara.VoidRatio(i) = BinaryResources.GetDouble(8)) Then
                ' The slots are filled at indices from BinaryResources.GetInt, and String.Concat
                ' joins them in index order, so the order of the appended pieces follows those
                ' indices rather than the order of these assignments; the same holds for each
                ' textParts block below.
                ReDim textParts(BinaryResources.GetInt(18) - 1)
                textParts(BinaryResources.GetInt(1)) = SoilFormula_Text
                textParts(BinaryResources.GetInt(0)) = SoilFormula_XML
                textParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57590)
                textParts(BinaryResources.GetInt(2)) = CStr(Math.Round(CalculatePara.Cohesion(i), BinaryResources.GetInt(2)))
                textParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60151)
                textParts(BinaryResources.GetInt(16)) = CStr(Math.Round(CalculatePara.VoidRatio(i) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2)))
                textParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 61911)
                SoilFormula_Text = String.Concat(textParts)
                If (IsFormula = True) Then
                    ReportDoc.Add_SimpleEqual(TextDecoder.Decode("", 57629), i, Math.Round(CalculatePara.Cohesion(i), BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                    ReportDoc.Add_SimpleEqual(GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59848), "", Math.Round(y, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade & TextDecoder.Decode("", 57718))
                End If
                ' pve is the depth-to-cohesion ratio that picks the branch at the threshold test
                ' below; the division comes only after the cohesion test above.
                pve = y / CalculatePara.Cohesion(i)
                ' Any pattern at or above GetInt(0) replaces y by positionb in the ratio, so for
                ' those patterns the branch choice depends on positionb rather than on y.
                If (Patternforpiletipfixed >= BinaryResources.GetInt(0)) Then
                    pve = positionb / CalculatePara.Cohesion(i)
                    If (IsFormula = True) Then
                        ReportDoc.Add_SimpleText(TextDecoder.Decode("", 61365))
                    End If
                End If
                If (IsFormula = True) Then
                    ReportDoc.Add_TwoParameterFraction(TextDecoder.Decode("", 61678), TextDecoder.Decode("", 62783), GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59848), TextDecoder.Decode("", 62818), TextDecoder.Decode("", 63730), "", Math.Round(pve, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61401))
                End If
                ' Ratios at or below the GetDouble(15) threshold use the plain product pv_Above *
                ' y; larger ratios go to the cohesion-reduced expression in the Else branch.
                If (pve <= BinaryResources.GetDouble(15)) Then
                    ' Example: pv_Above 18 and y 5 give pv 90.
                    pv = pv_Above * y
                    If (IsFormula = True) Then
                        ReportDoc.Add_SimpleText(TextDecoder.Decode("", 60552))
                        ReportDoc.Add_TwoParameterMultiply(TextDecoder.Decode("", 57716), TextDecoder.Decode("", 59199), TextDecoder.Decode("", 59854), TextDecoder.Decode("", 60100), GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59848), TextDecoder.Decode("", 62818), Math.Round(pv, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade, Math.Round(pv_Above, BinaryResources.GetInt(2)), Math.Round(y, BinaryResources.GetInt(2)))
                    End If
                    ReDim textParts(BinaryResources.GetInt(21) - 1)
                    textParts(BinaryResources.GetInt(1)) = SoilFormula_Text
                    textParts(BinaryResources.GetInt(0)) = SoilFormula_XML
                    textParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59276)
                    textParts(BinaryResources.GetInt(2)) = CStr(Math.Round(pv_Above, BinaryResources.GetInt(2)))
                    textParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62900)
                    textParts(BinaryResources.GetInt(16)) = CStr(Math.Round(y, BinaryResources.GetInt(2)))
                    textParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 58576)
                    textParts(BinaryResources.GetInt(18)) = CStr(Math.Round(pv, BinaryResources.GetInt(2)))
                    textParts(BinaryResources.GetInt(19)) = Label_FunctionCharacter.Grade
                    textParts(BinaryResources.GetInt(20)) = TextDecoder.Decode("", 61913)
                    SoilFormula_Text = String.Concat(textParts)
                    ' The zones are tested in this order, so where the top ramp and the bottom
                    ' taper overlap, the top ramp wins.
                    If (h < MaxLayerP_WithDesignElevation) Then
                        ' Top ramp: ph rises linearly from nothing at h 0 to pv at h equal to
                        ' MaxLayerP_WithDesignElevation. Example: pv 90,
                        ' MaxLayerP_WithDesignElevation 2 and h 1 give slope 45 and ph 45.
                        pv_Current = pv / MaxLayerP_WithDesignElevation
                        ph = pv_Current * h
                        If (IsFormula = True) Then
                            ReportDoc.Add_SimpleText(TextDecoder.Decode("", 62230))
                            ReportDoc.Add_FractionTwoByOne(TextDecoder.Decode("", 60806), TextDecoder.Decode("", 60197), TextDecoder.Decode("", 60806), TextDecoder.Decode("", 59199), "", TextDecoder.Decode("", 61555), TextDecoder.Decode("", 59757), "", TextDecoder.Decode("", 59848), TextDecoder.Decode("", 61833), "", Math.Round(ph, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                            ReportDoc.Add_SimpleEqual(TextDecoder.Decode("", 61555), TextDecoder.Decode("", 59757), Math.Round(h, BinaryResources.GetInt(2)), Label_FunctionCharacter.Panel)
                        End If
                    ElseIf (h > ylast - MaxLayerP_WithMaxD) Then
                        If (IsFormula = True) Then
                            ReportDoc.Add_SimpleText(TextDecoder.Decode("", 62129))
                        End If
                        pv_Current = pv / MaxLayerP_WithMaxD
                        ' ph falls linearly from pv at ylast - MaxLayerP_WithMaxD to nothing at
                        ' ylast. Example: pv 90, MaxLayerP_WithMaxD 2, ylast 10 and h 9 give slope
                        ' 45 and ph 90 - 45 * 1 = 45.
                        ph = pv - pv_Current * (h - (ylast - MaxLayerP_WithMaxD))
                        If (IsFormula = True) Then
                            ReportDoc.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60806), TextDecoder.Decode("", 60197), TextDecoder.Decode("", 60806), TextDecoder.Decode("", 59199), TextDecoder.Decode("", 63093), TextDecoder.Decode("", 57594), TextDecoder.Decode("", 59199), TextDecoder.Decode("", 61555), TextDecoder.Decode("", 61745), Math.Round(ph, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                            ReportDoc.Add_SimpleEqual(TextDecoder.Decode("", 61555), TextDecoder.Decode("", 59757), Math.Round(h, BinaryResources.GetInt(2)), Label_FunctionCharacter.Panel)
                        End If
                        ' With Continue_calBelowBottom set, depths at or beyond ylast minus
                        ' MaxLayerP_WithDesignElevation / GetDouble(11) overwrite the taper value,
                        ' while the report lines already added for the taper stay.
                        If (Continue_calBelowBottom = True) Then
                            If (h >= (ylast - MaxLayerP_WithDesignElevation / BinaryResources.GetDouble(11))) Then
                                ' This reuses the taper slope but measures from ylast, so ph
                                ' climbs back toward pv as h nears ylast. Example: pv 90, slope
                                ' 45, ylast 10 and h 9.5 give 90 - 45 * 0.5 = 67.5 instead of the
                                ' taper's 22.5.
                                ph = pv - pv_Current * (ylast - h)
                                If (IsFormula = True) Then
                                    ReportDoc.Add_SimpleText(TextDecoder.Decode("", 59128))
                                    ReportDoc.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60806), TextDecoder.Decode("", 60197), TextDecoder.Decode("", 60806), TextDecoder.Decode("", 59199), TextDecoder.Decode("", 63093), TextDecoder.Decode("", 61640), TextDecoder.Decode("", 59199), TextDecoder.Decode("", 61555), TextDecoder.Decode("", 61745), Math.Round(ph, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                                End If
                            End If
                        End If
                    Else
                        ' Between the two ramps, the value stays constant at pv.
                        ph = pv
                        If (IsFormula = True) Then
                            ReportDoc.Add_SimpleEqual(TextDecoder.Decode("", 60496), TextDecoder.Decode("", 60197), Math.Round(ph, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                        End If
                    End If
                Else
                    ' Factorc_Last takes GetDouble(22) by default, and GetDouble(9) when
                    ' MaxLayerP_WithDesignElevation_PilePosition is under GetDouble(92).
                    Dim Factorc_Last As Double = BinaryResources.GetDouble(22)
                    If (MaxLayerP_WithDesignElevation_PilePosition < BinaryResources.GetDouble(92)) Then
                        Factorc_Last = BinaryResources.GetDouble(9)
                    End If
                    ' ptemp is the divisor of the cohesion term and ptemp2 the outer multiplier;
                    ' both start at y.
                    Dim ptemp As Double = y
                    Dim ptemp2 As Double = y
                    If (Patternforpiletipfixed = BinaryResources.GetInt(0)) Then
                        ptemp = positionb
                        ptemp2 = positionb
                    End If
                    ' ptemp2 copies ptemp before ptemp is overwritten, so the multiplier keeps the
                    ' depth chosen above while only the divisor switches to positionb.
                    If (Patternforpiletipfixed = BinaryResources.GetInt(3)) Then
                        ptemp2 = ptemp
                        ptemp = positionb
                    End If
                    ' pv is the multiplier times the quantity GetDouble(9), less the cohesion term
                    ' Factorc_Last * GetDouble(15) * Cohesion(i) / ptemp, plus zb. A larger
                    ' cohesion or a smaller divisor therefore lowers pv.
                    pv = ptemp2 * (BinaryResources.GetDouble(9) - Factorc_Last * BinaryResources.GetDouble(15) * CalculatePara.Cohesion(i) / ptemp + zb)
                    ReDim textParts(BinaryResources.GetInt(16) - 1)
                    textParts(BinaryResources.GetInt(1)) = SoilFormula_Text
                    textParts(BinaryResources.GetInt(0)) = SoilFormula_XML
                    textParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62832)
                    textParts(BinaryResources.GetInt(2)) = CStr(Math.Round(Factorc_Last, BinaryResources.GetInt(2)))
                    textParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61707)
                    SoilFormula_Text = String.Concat(textParts)
                    If (IsFormula = True) Then
                        ' Only pattern values 0, 1 and 2 add formula lines; any other value still
                        ' computes pv but reports nothing here.
                        Select Case Patternforpiletipfixed
                            Case 0
                                ReportDoc.Add_ThreeParameterMerge(TextDecoder.Decode("", 60806), TextDecoder.Decode("", 59199), GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59848), TextDecoder.Decode("", 62818), "", TextDecoder.Decode("", 63093), "", Factorc_Last & TextDecoder.Decode("", 58425), "", "", TextDecoder.Decode("", 59073), GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 59946) & GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59848), "", "", "", Math.Round(pv, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                            Case 1
                                ReportDoc.Add_SimpleText(TextDecoder.Decode("", 58584))
                                ReportDoc.Add_SimpleEqual(GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59848), TextDecoder.Decode("", 59386), Math.Round(positionb, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                                ReportDoc.Add_ThreeParameterMerge(TextDecoder.Decode("", 60806), TextDecoder.Decode("", 59199), GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59848), TextDecoder.Decode("", 62818), "", TextDecoder.Decode("", 63093), "", Factorc_Last & TextDecoder.Decode("", 58425), "", "", TextDecoder.Decode("", 59073), GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 59946) & GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 61844), "", "", "", Math.Round(pv, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                            Case 2
                                ReportDoc.Add_SimpleText(TextDecoder.Decode("", 60611))
                                ReportDoc.Add_SimpleText(TextDecoder.Decode("", 58392))
                                ReportDoc.Add_SimpleEqual(GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59848), TextDecoder.Decode("", 59386), Math.Round(positionb, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                                ReportDoc.Add_ThreeParameterMerge(TextDecoder.Decode("", 60806), TextDecoder.Decode("", 59199), GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59848), TextDecoder.Decode("", 63667), "", TextDecoder.Decode("", 63093), "", Factorc_Last & TextDecoder.Decode("", 58425), "", "", TextDecoder.Decode("", 59073), GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 59946) & GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 61844), "", "", "", Math.Round(pv, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                        End Select
                    End If
                    ' pv is floored at the same pv_Above * y product the other branch uses, so
                    ' cohesion can lower the result only down to that value. Example: pv_Above 18,
                    ' y 5 and a computed pv of 60 give pv 90.
                    If (pv < pv_Above * y) Then
                        pv = pv_Above * y
                        If (IsFormula = True) Then
                            ReportDoc.Add_SimpleEqual(TextDecoder.Decode("", 61505), TextDecoder.Decode("", 59199), Math.Round(pv, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                        End If
                    End If
                    ' Unlike the other branch, there is no bottom taper here: depths below the top
                    ' ramp take pv directly.
                    If (h < MaxLayerP_WithDesignElevation) Then
                        pv_Current = pv / MaxLayerP_WithDesignElevation
                        ph = pv_Current * h
                        If (IsFormula = True) Then
                            ReportDoc.Add_SimpleText(TextDecoder.Decode("", 60942))
                            ReportDoc.Add_FractionTwoByOne(TextDecoder.Decode("", 60806), TextDecoder.Decode("", 60197), TextDecoder.Decode("", 60806), TextDecoder.Decode("", 59199), "", TextDecoder.Decode("", 61555), TextDecoder.Decode("", 59757), "", TextDecoder.Decode("", 61555), TextDecoder.Decode("", 61219), "", Math.Round(ph, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                            ReportDoc.Add_SimpleEqual(TextDecoder.Decode("", 61555), TextDecoder.Decode("", 59757), Math.Round(h, BinaryResources.GetInt(2)), Label_FunctionCharacter.Panel)
                        End If
                    Else
                        ph = pv
                        If (IsFormula = True) Then
                            ReportDoc.Add_SimpleEqual(TextDecoder.Decode("", 57797), TextDecoder.Decode("", 60197), Math.Round(ph, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                        End If
                    End If
                End If
                ' Scaling by layernumber_Last applies to both cohesion branches; layernumber
                ' itself enters only the report line below.
                ph = ph * layernumber_Last
                ' The 0/1 result of the layernumber_Last comparison is matched against GetInt(1),
                ' and IsFormula must also be true, before the scaling is written to the report.
                If (If(layernumber_Last = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) And IsFormula = True) Then
                    ReportDoc.Add_SimpleText(TextDecoder.Decode("", 63309))
                    ReportDoc.Add_TwoParameterMultiply(TextDecoder.Decode("", 60806), TextDecoder.Decode("", 57794), TextDecoder.Decode("", 63039) & Math.Round(layernumber * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59301), "", TextDecoder.Decode("", 60806), TextDecoder.Decode("", 60197), Math.Round(ph, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                End If
            End If
            ' The floor also covers the path where the cohesion test failed, so the returned value
            ' is never below GetDouble(8).
            ph = Math.Max(ph, BinaryResources.GetDouble(8))
            ' Text and the final report line are added only for values strictly above the floor.
            If (ph > BinaryResources.GetDouble(8)) Then
                ReDim textParts(BinaryResources.GetInt(17) - 1)
                textParts(BinaryResources.GetInt(1)) = SoilFormula_Text
                textParts(BinaryResources.GetInt(0)) = SoilFormula_XML
                textParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57606)
                textParts(BinaryResources.GetInt(2)) = CStr(Math.Round(ph, BinaryResources.GetInt(2)))
                textParts(BinaryResources.GetInt(15)) = Label_FunctionCharacter.Grade
                textParts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 61913)
                SoilFormula_Text = String.Concat(textParts)
                If (IsFormula = True) Then
                    ReportDoc.Add_SimpleEqual(TextDecoder.Decode("", 60899), TextDecoder.Decode("", 57794), Math.Round(ph, BinaryResources.GetInt(2)), Label_FunctionCharacter.Grade)
                End If
            End If
            ' Assigning to the function name sets the return value.
            PpeckFHWA = ph
        Else
            ' Cases skipped by the guard leave SoilFormula_Text and ReportDoc untouched.
            PpeckFHWA = BinaryResources.GetDouble(8)
        End If

    End Function


End Module
