' Builds per-layer soil data in two ways: one routine draws new values for a soil layer's varied
' parameters, and the other writes a layer out as text. SOIL_Statistical reads the base values,
' spreads and limits from S1 and writes only the drawn fields into S2, so S2 must already hold the
' layer's other values. SoilToString appends the layer to e as lines split by DIVS. Groups of
' lines are added only when MyVER reaches a threshold, so the order and gating of these appends is
' the record layout that any reader must follow.
Imports DeepEx
Partial Module MODsoils
    ''' <summary>
    ''' Does nothing unless S1.UseInVariation is set. For each parameter whose VAR_ flag is on, it
    ''' builds a spread Efin and two bounds, mean + Efin times LIMmD_ or LIMmU_, each clamped to a
    ''' floor. It then passes the mean, spread and bounds to GetGausse and stores the result in S2.
    ''' Parameters whose flag is off keep whatever S2 already holds.
    ''' </summary>
    Sub SOIL_Statistical(ByRef S1 As EarthPressure.SoilLayer2, ByRef S2 As EarthPressure.SoilLayer2)
        If S1.UseInVariation Then
            Dim Efin As Double
            Dim aC As Double, aE As Double, aK As Double, aFR As Double, aSU As Double, aEur As Double, amE As Double
            Dim DOWN_c As Double, UP_c As Double, DOWN_E As Double, UP_E As Double
            Dim DOWN_K As Double, UP_K As Double, DOWN_Fr As Double, UP_Fr As Double
            Dim DOWN_Su As Double, UP_Su As Double, DOWN_Rur As Double, UP_Rur As Double
            Dim DOWN_ME As Double, UP_ME As Double
            Dim Knew As Double, KAPold As Double
            ' In percentage mode each STD_ value is a percent of its mean. Example: cohesion 20
            ' with STD_c 10 gives Efin 2, and with LIMmD_c -2 and LIMmU_c 2 the bounds are 16 and
            ' 24.
            If S1.Use_Percentages Then
                If S1.VAR_C Then 'varia C
                    Efin = S1.Cohesion * S1.STD_c / 100.0
                    ' Both bounds are clamped at 0, so a large negative multiplier or spread
                    ' cannot make the lower cohesion limit negative.
                    DOWN_c = S1.Cohesion + Efin * S1.LIMmD_c : DOWN_c = Math.Max(DOWN_c, 0)
                    UP_c = S1.Cohesion + Efin * S1.LIMmU_c : UP_c = Math.Max(UP_c, 0)
                    aC = GetGausse(S1.Cohesion, Efin, True, DOWN_c, UP_c)
                    S2.Cohesion = aC
                End If
                If S1.VAR_FR Then
                    Efin = S1.FrictionAngle * S1.STD_Fr / 100.0
                    DOWN_Fr = S1.FrictionAngle + Efin * S1.LIMmD_Fr : DOWN_Fr = Math.Max(DOWN_Fr, 0)
                    UP_Fr = S1.FrictionAngle + Efin * S1.LIMmU_Fr : UP_Fr = Math.Max(UP_Fr, 0)
                    aFR = GetGausse(S1.FrictionAngle, Efin, True, DOWN_Fr, UP_Fr)
                    S2.FrictionAngle = aFR
                    ' Rankine's active ratio (1 - sin φ)/(1 + sin φ) is computed for the drawn and
                    ' the base angle. The stored coefficient is then scaled by their ratio, so any
                    ' offset it has from pure Rankine carries over. Example: φ 30 gives 0.3333 and
                    ' φ 33 gives 0.2948, a ratio of 0.8845.
                    Knew = (1.0 - Math.Sin(S2.FrictionAngle * Math.PI / 180.0)) / (1.0 + Math.Sin(S2.FrictionAngle * Math.PI / 180.0))
                    KAPold = (1.0 - Math.Sin((S1.FrictionAngle) * Math.PI / 180.0)) / (1.0 + Math.Sin((S1.FrictionAngle) * Math.PI / 180.0))
                    S2.RankineActiveCoefficient = S1.RankineActiveCoefficient * Knew / KAPold
                    ' The angle used here is yAngle plus friction angle. The new value reads
                    ' S2.yAngle and the old one reads S1.yAngle, so S2.yAngle must be set before
                    ' the call.
                    Knew = (1.0 - Math.Sin((S2.yAngle + S2.FrictionAngle) * Math.PI / 180.0)) / (1.0 + Math.Sin((S2.yAngle + S2.FrictionAngle) * Math.PI / 180.0))
                    KAPold = (1.0 - Math.Sin((S1.yAngle + S1.FrictionAngle) * Math.PI / 180.0)) / (1.0 + Math.Sin((S1.yAngle + S1.FrictionAngle) * Math.PI / 180.0))
                    S2.ActiveCoefficientCv = S1.ActiveCoefficientCv * Knew / KAPold
                    ' The passive coefficients use the inverse ratio (1 + sin φ)/(1 - sin φ) and
                    ' are scaled the same way as the active ones.
                    Knew = (1.0 + Math.Sin(S2.FrictionAngle * Math.PI / 180.0)) / (1.0 - Math.Sin(S2.FrictionAngle * Math.PI / 180.0))
                    KAPold = (1.0 + Math.Sin((S1.FrictionAngle) * Math.PI / 180.0)) / (1.0 - Math.Sin((S1.FrictionAngle) * Math.PI / 180.0))
                    S2.RankinePassiveCoefficient = S1.RankinePassiveCoefficient * Knew / KAPold
                    Knew = (1.0 + Math.Sin((S2.yAngle + S2.FrictionAngle) * Math.PI / 180.0)) / (1.0 - Math.Sin((S2.yAngle + S2.FrictionAngle) * Math.PI / 180.0))
                    KAPold = (1.0 + Math.Sin((S1.yAngle + S1.FrictionAngle) * Math.PI / 180.0)) / (1.0 - Math.Sin((S1.yAngle + S1.FrictionAngle) * Math.PI / 180.0))
                    S2.PassiveCoefficientCv = S1.PassiveCoefficientCv * Knew / KAPold
                End If
                ' Undrained shear strength is varied only when SoilType equals 1, even if VAR_Su
                ' is set.
                If S1.VAR_Su And S1.SoilType = 1 Then  ' varia Su
                    Efin = S1.UndrainedShearStrength * S1.STD_Su / 100.0
                    DOWN_Su = S1.UndrainedShearStrength + Efin * S1.LIMmD_Su : DOWN_Su = Math.Max(DOWN_Su, 0)
                    UP_Su = S1.UndrainedShearStrength + Efin * S1.LIMmU_Su : UP_Su = Math.Max(UP_Su, 0)
                    aSU = GetGausse(S1.UndrainedShearStrength, Efin, True, DOWN_Su, UP_Su)
                    S2.UndrainedShearStrength = aSU
                End If
                ' aEur starts as the layer's unload/reload ratio and is the mean for the VAR_Rur
                ' draw below.
                aEur = S1.EurRatio
                If S1.VAR_E Then 'varia E
                    Efin = S1.ElasticModulus * S1.STD_E / 100.0
                    ' Stiffness bounds are floored at 0.1 rather than 0, so the drawn modulus
                    ' range stays strictly positive.
                    DOWN_E = S1.ElasticModulus + Efin * S1.LIMmD_E : DOWN_E = Math.Max(DOWN_E, 0.1)
                    UP_E = S1.ElasticModulus + Efin * S1.LIMmU_E : UP_E = Math.Max(UP_E, 0.1)
                    aE = GetGausse(S1.ElasticModulus, Efin, True, DOWN_E, UP_E)
                    S2.ElasticModulus = (aE)
                End If
                If S1.VAR_K Then 'varia K
                    Efin = S1.InterfaceFriction * S1.STD_K / 100.0
                    ' Interface friction bounds are floored at 0.1, the same floor as the modulus.
                    DOWN_K = S1.InterfaceFriction + Efin * S1.LIMmD_K : DOWN_K = Math.Max(DOWN_K, 0.1)
                    UP_K = S1.InterfaceFriction + Efin * S1.LIMmU_K : UP_K = Math.Max(UP_K, 0.1)
                    aK = GetGausse(S1.InterfaceFriction, Efin, True, DOWN_K, UP_K)
                    S2.InterfaceFriction = aK
                End If
                If S1.VAR_Rur Then
                    Efin = aEur * S1.STD_Rur / 100.0
                    ' The unload/reload ratio bounds are floored at 1.01, keeping the range above
                    ' 1.
                    DOWN_Rur = aEur + Efin * S1.LIMmD_Rur : DOWN_Rur = Math.Max(DOWN_Rur, 1.01)
                    UP_Rur = aEur + Efin * S1.LIMmU_Rur : UP_Rur = Math.Max(UP_Rur, 1.01)
                    ' The drawn ratio is kept in the local aEur.
                    aEur = GetGausse(aEur, Efin, True, DOWN_Rur, UP_Rur)
                End If
                If S1.VAR_mE Then 'varia mE
                    Efin = S1.ModulusExponent * S1.STD_mE / 100.0
                    ' The modulus exponent bounds are floored at 0.05.
                    DOWN_ME = S1.ModulusExponent + Efin * S1.LIMmD_mE : DOWN_ME = Math.Max(DOWN_ME, 0.05)
                    UP_ME = S1.ModulusExponent + Efin * S1.LIMmU_mE : UP_ME = Math.Max(UP_ME, 0.05)
                    amE = GetGausse(S1.ModulusExponent, Efin, True, DOWN_ME, UP_ME)
                    S2.ModulusExponent = amE
                End If
            ElseIf Not S1.Use_Percentages Then
                If S1.VAR_C Then 'varia C
                    Efin = S1.STD_c
                    DOWN_c = S1.Cohesion + Efin * S1.LIMmD_c : DOWN_c = Math.Max(DOWN_c, 0)
                    UP_c = S1.Cohesion + Efin * S1.LIMmU_c : UP_c = Math.Max(UP_c, 0)
                    aC = GetGausse(S1.Cohesion, Efin, True, DOWN_c, UP_c)
                    S2.Cohesion = aC
                End If
                If S1.VAR_FR Then
                    Efin = S1.STD_Fr
                    DOWN_Fr = S1.FrictionAngle + Efin * S1.LIMmD_Fr : DOWN_Fr = Math.Max(DOWN_Fr, 0)
                    UP_Fr = S1.FrictionAngle + Efin * S1.LIMmU_Fr : UP_Fr = Math.Max(UP_Fr, 0)
                    aFR = GetGausse(S1.FrictionAngle, Efin, True, DOWN_Fr, UP_Fr)
                    S2.FrictionAngle = aFR
                    Knew = (1.0 - Math.Sin(S2.FrictionAngle * Math.PI / 180.0)) / (1.0 + Math.Sin(S2.FrictionAngle * Math.PI / 180.0))
                    KAPold = (1.0 - Math.Sin((S1.FrictionAngle) * Math.PI / 180.0)) / (1.0 + Math.Sin((S1.FrictionAngle) * Math.PI / 180.0))
                    S2.RankineActiveCoefficient = S1.RankineActiveCoefficient * Knew / KAPold
                    Knew = (1.0 - Math.Sin((S2.yAngle + S2.FrictionAngle) * Math.PI / 180.0)) / (1.0 + Math.Sin((S2.yAngle + S2.FrictionAngle) * Math.PI / 180.0))
                    KAPold = (1.0 - Math.Sin((S1.yAngle + S1.FrictionAngle) * Math.PI / 180.0)) / (1.0 + Math.Sin((S1.yAngle + S1.FrictionAngle) * Math.PI / 180.0))
                    S2.ActiveCoefficientCv = S1.ActiveCoefficientCv * Knew / KAPold
                    Knew = (1.0 + Math.Sin(S2.FrictionAngle * Math.PI / 180.0)) / (1.0 - Math.Sin(S2.FrictionAngle * Math.PI / 180.0))
                    KAPold = (1.0 + Math.Sin((S1.FrictionAngle) * Math.PI / 180.0)) / (1.0 - Math.Sin((S1.FrictionAngle) * Math.PI / 180.0))
                    S2.RankinePassiveCoefficient = S1.RankinePassiveCoefficient * Knew / KAPold
                    Knew = (1.0 + Math.Sin((S2.yAngle + S2.FrictionAngle) * Math.PI / 180.0)) / (1.0 - Math.Sin((S2.yAngle + S2.FrictionAngle) * Math.PI / 180.0))
                    KAPold = (1.0 + Math.Sin((S1.yAngle + S1.FrictionAngle) * Math.PI / 180.0)) / (1.0 - Math.Sin((S1.yAngle + S1.FrictionAngle) * Math.PI / 180.0))
                    S2.PassiveCoefficientCv = S1.PassiveCoefficientCv * Knew / KAPold
                End If
                If S1.VAR_Su And S1.SoilType = 1 Then  ' varia Su
                    Efin = S1.STD_Su
                    DOWN_Su = S1.UndrainedShearStrength + Efin * S1.LIMmD_Su : DOWN_Su = Math.Max(DOWN_Su, 0)
                    UP_Su = S1.UndrainedShearStrength + Efin * S1.LIMmU_Su : UP_Su = Math.Max(UP_Su, 0)
                    aSU = GetGausse(S1.UndrainedShearStrength, Efin, True, DOWN_Su, UP_Su)
                    S2.UndrainedShearStrength = aSU
                End If
                aEur = S1.EurRatio
                If S1.VAR_E Then 'varia E
                    Efin = S1.STD_E
                    DOWN_E = S1.ElasticModulus + Efin * S1.LIMmD_E : DOWN_E = Math.Max(DOWN_E, 0.1)
                    UP_E = S1.ElasticModulus + Efin * S1.LIMmU_E : UP_E = Math.Max(UP_E, 0.1)
                    aE = GetGausse(S1.ElasticModulus, Efin, True, DOWN_E, UP_E)
                    S2.ElasticModulus = (aE)
                End If
                If S1.VAR_K Then 'varia K
                    Efin = S1.STD_K
                    DOWN_K = S1.InterfaceFriction + Efin * S1.LIMmD_K : DOWN_K = Math.Max(DOWN_K, 0.1)
                    UP_K = S1.InterfaceFriction + Efin * S1.LIMmU_K : UP_K = Math.Max(UP_K, 0.1)
                    aK = GetGausse(S1.InterfaceFriction, Efin, True, DOWN_K, UP_K)
                    S2.InterfaceFriction = aK
                End If
                If S1.VAR_Rur Then
                    Efin = S1.STD_Rur
                    DOWN_Rur = aEur + Efin * S1.LIMmD_Rur : DOWN_Rur = Math.Max(DOWN_Rur, 1.01)
                    UP_Rur = aEur + Efin * S1.LIMmU_Rur : UP_Rur = Math.Max(UP_Rur, 1.01)
                    aEur = GetGausse(aEur, Efin, True, DOWN_Rur, UP_Rur)
                End If
                If S1.VAR_mE Then 'varia mE
                    Efin = S1.STD_mE
                    DOWN_ME = S1.ModulusExponent + Efin * S1.LIMmD_mE : DOWN_ME = Math.Max(DOWN_ME, 0.05)
                    UP_ME = S1.ModulusExponent + Efin * S1.LIMmU_mE : UP_ME = Math.Max(UP_ME, 0.05)
                    amE = GetGausse(S1.ModulusExponent, Efin, True, DOWN_ME, UP_ME)
                    S2.ModulusExponent = amE
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends to e rather than replacing it, so several layers can be written into one string in
    ''' turn. S is passed ByRef and may be changed by the blank-name handling.
    ''' </summary>
    Sub SoilToString(ByRef e As String, ByRef S As EarthPressure.SoilLayer2, ByRef DIVS As String, ByRef MyVER As Double)
        ' An empty Name or Description is replaced in S itself by a single space, so the written
        ' line is never empty.
        If S.Name = "" Then S.Name = " "
        If S.Description = "" Then S.Description = " "
        e += S.Name + vbCrLf
        ' The description line exists only from version 8.136. Because it sits right after the
        ' name, every later line shifts by one position depending on the version.
        If MyVER >= 8.136 Then e += S.Description + vbCrLf
        ' The colour is stored as its ARGB integer.
        e += S.Color.ToArgb() & vbCrLf
        e += S.UseInVariation & vbCrLf
        ' The & operator turns Booleans into "True" or "False" and numbers into text. Both depend
        ' on the current culture, so DIVS must differ from the decimal separator for a line to
        ' split back.
        e += S.IsDrained & DIVS & S.IsUndrained & DIVS & S.Model & vbCrLf
        e += CStr(S.Cohesion) & DIVS & S.FrictionAngle & DIVS & S.UnitWeightDry & DIVS & S.UnitWeightTotal & DIVS & S.ShearStiffnessX & DIVS & S.ShearStiffnessZ & vbCrLf
        e += CStr(S.Cc) & DIVS & S.Ch & DIVS & S.Cr & DIVS & S.Cv & DIVS & CStr(S.InitialVoidRatio) & vbCrLf
        e += CStr(S.ElasticModulus) & DIVS & S.Eoed & DIVS & S.EurRatio & DIVS & S.ModulusExponent & DIVS & S.PoissonRatio & DIVS & S.PoissonRatioUnload & DIVS & S.yAngle & vbCrLf
        e += CStr(S.e50) & DIVS & S.InterfaceFriction & DIVS & S.kReese & vbCrLf
        If MyVER >= 6.01 Then
            ' The undrained and drained flags are written again here, in the reverse order from
            ' the earlier line.
            e += S.IsUndrained & DIVS & S.IsDrained & DIVS & S.SpringType & vbCrLf
            e += S.Coefh & DIVS & S.Coefv & vbCrLf
            e += S.ActiveCoefficientCv & DIVS & S.RankineActiveCoefficient & DIVS & S.KoNormallyConsolidated & DIVS & S.PassiveCoefficientCv & DIVS & S.RankinePassiveCoefficient & vbCrLf
            ' The first value written is the product rkur × ElasticModulus, not rkur alone.
            e += (S.rkur * S.ElasticModulus) & DIVS & S.Kwu & DIVS & S.Pa & DIVS & S.Pref & vbCrLf
        End If
        If MyVER >= 6.1 Then
            e += S.UndrainedShearStrength & vbCrLf
        End If
        If MyVER >= 6.13 Then ' 15.03.2013
            ' qC, qS and qNK are written here and written again in the version 8.092 group.
            e += CStr(S.nSPT) & DIVS & S.qC & DIVS & S.qS & DIVS & S.qNK & vbCrLf
        End If
        If MyVER >= 7.05 Then ' 29.10.2013
            e += CStr(S.MinSh) & vbCrLf
        End If
        ' This test is strictly greater than, so a version of exactly 7.07 leaves out these three
        ' lines.
        If MyVER > 7.07 Then ' 29.07.2014
            e += S.Use_Percentages & vbCrLf
            e += S.STD_c & DIVS & S.STD_E & DIVS & S.STD_Fr & DIVS & S.STD_K & DIVS & S.STD_mE & DIVS & S.STD_Rur & DIVS & S.STD_Su & vbCrLf
            ' The seven flags follow the same order as the STD_ values on the line above.
            e += S.VAR_C & DIVS & S.VAR_E & DIVS & S.VAR_FR & DIVS & S.VAR_K & DIVS & S.VAR_mE & DIVS & S.VAR_Rur & DIVS & CStr(S.VAR_Su) & vbCrLf
        End If
        If MyVER >= 7.09 Then ' 04.09.2014
            e += S.MinK & vbCrLf
        End If
        If MyVER >= 8.061 Then
            e += S.Eu & vbCrLf
        End If
        If MyVER >= 8.082 Then '04.02.2018
            e += S.Bond & vbCrLf
        End If
        If MyVER >= 8.089 Then '28.03.2018
            e += S.UseParatieResistance & vbCrLf
        End If
        If MyVER >= 8.092 Then ' 03.04.2018
            ' This append has no line break, so the two statements form one line of thirteen
            ' values.
            e += S.nHammer & DIVS & S.qC & DIVS & S.qS & DIVS & S.qNK & DIVS & S.OCR & DIVS
            e += S.DR & DIVS & S.D50 & DIVS & S.ConstantVolumeFrictionAngle & DIVS & S.FRpeak & DIVS & S.N60 & DIVS & S.SVeff & DIVS & S.SVtot & DIVS & S.PIindex & vbCrLf
        End If
        If MyVER >= 8.095 Then ' 13.04.2018
            e += S.PL & vbCrLf
        End If
        If MyVER >= 8.153 Then ' 13.10.2019
            e += S.NormalisedOcr & vbCrLf
        End If
        If MyVER >= 8.158 Then ' 13.11.2019
            e += S.Ks_Nails & vbCrLf
        End If
        If MyVER >= 8.169 Then ' 13.04.2022
            e += S.SimpleClayType & vbCrLf
        End If
        If MyVER >= 8.18 Then ' 07.12.2022
            e += S.BondNails & vbCrLf
        End If
        If MyVER >= 9.02 Then '05.03.2024 - Cohesionless
            ' The nine grain-size and index values form a single line, with only the last one
            ' closing it.
            e += S.D10 & DIVS
            e += S.D30 & DIVS
            e += S.D60 & DIVS
            e += S.Cu & DIVS
            e += S.Ccc & DIVS
            e += S.eVoid & DIVS
            e += S.gSolids & DIVS
            e += S.LLlimit & DIVS
            e += S.PLlimit & vbCrLf
        End If
    End Sub

End Module
