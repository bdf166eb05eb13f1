' Computes one result for element phantu of a SoilMath.SoilData2 from its Cohesion and VoidRatio
' entries, and records each step as it goes. When VoidRatio equals the slot-8 value and Cohesion
' exceeds it, a Cohesion term tinh5 is built first and then spread over Sosanh relative to d0.
' When VoidRatio exceeds that value, a coefficient k from VoidRatio gives a term tinh4, and, with
' positive Cohesion, a replacement tinh5. The two terms are summed into the returned as1. The
' steps are written into the FractionBuilder f only while vatmin is True, but the summary string
' chesongphangang is appended to on every call that passes the d0 check; all thresholds and
' factors are read from BinaryResources slots and all text from TextDecoder.
Partial Module SoilSpringSetup
    ''' <summary>
    ''' Returns as1 and changes chesongphangang and f in place; ud, db, isLimited, phimin, u,
    ''' vatmin, s, Ap and optTruotMin are only read here, even where they are passed ByRef.
    ''' </summary>
    Function Ppeck(ByRef ud As SoilMath.SoilData2, ByVal phantu As Integer, ByVal phi As Double, ByVal Sosanh As Double, ByVal d0 As Double, ByVal lamTron As Double,
                   ByRef db As Double, ByRef isLimited As Boolean, ByRef chesongphangang As String, ByRef ketluanvatmin As String, _
                   ByRef phimin As Double, ByRef u As Double, ByRef vatmin As Boolean, ByRef f As FormulaFormatting.FractionBuilder, ByRef s As ProjectInfoHelper.ProjectInfo2, _
                   ByRef Ap As Double, ByRef optTruotMin As Integer) As Double

        ' tinh5 and tinh4 are the two terms summed into as1. tinh1 is the value before it is
        ' spread over Sosanh, tinh2 is the AP1/Cohesion ratio, tinh3 is a copy of db, ptt2 is a
        ' slope and k is the VoidRatio coefficient.
        Dim tinh1, tinh2, tinh3, tinh4, tinh5, k As Double
        Dim as1, as1truot, AP1, ptt2 As Double
        ' tinh5, tinh4 and as1 start at the double in slot 8, which is also the Math.Max floor and
        ' the value most tests compare with, so a term whose branch is skipped enters the sum at
        ' exactly that starting value.
        tinh5 = BinaryResources.GetDouble(8)
        tinh4 = BinaryResources.GetDouble(8)
        ' Working on a copy means db is never written by this function.
        tinh3 = db
        as1 = BinaryResources.GetDouble(8)
        ' When d0 equals the slot-8 value nothing is computed, logged or appended, and the
        ' starting as1 is returned; the divisions by a multiple of d0 further down therefore only
        ' run with a d0 that passed this test.
        If d0 <> BinaryResources.GetDouble(8) Then
            If vatmin = True Then
                ' The inner If turns phimin = slot 9 into 1 or 0 and compares that flag with
                ' integer slot 1; the same flag test, alone or paired with u equal to slot 8,
                ' gates every later phimin step.
                If If(phimin = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) And u = BinaryResources.GetDouble(8) Then
                    f.Add_SimpleText(TextDecoder.Decode("", 60600))
                    f.Add_SimpleEqual(TextDecoder.Decode("", 61483), TextDecoder.Decode("", 57900), Math.Round(phimin, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58419))
                End If
            End If
            ' optTruotMin chooses AP1, which divides Cohesion's share in the reduced formula and
            ' is the ratio numerator, and as1truot, which multiplies that formula. 0 uses phi for
            ' both, 1 uses Ap for both, and 2 uses Ap for AP1 but phi for as1truot. Any other
            ' value leaves both at the Double default of 0.
            Select Case optTruotMin
                Case 0
                    AP1 = phi
                    as1truot = AP1
                Case 1
                    AP1 = Ap
                    as1truot = Ap
                    If vatmin = True Then
                        f.Add_SimpleText(TextDecoder.Decode("", 63715))
                        f.Add_SimpleText(TextDecoder.Decode("", 58437))
                    End If
                Case 2
                    AP1 = Ap
                    as1truot = phi
                    If vatmin = True Then
                        f.Add_SimpleText(TextDecoder.Decode("", 63715))
                        f.Add_SimpleText(TextDecoder.Decode("", 58437))
                        f.Add_SimpleText(TextDecoder.Decode("", 59000))
                    End If
            End Select
            ' This path needs Cohesion above and VoidRatio equal to the slot-8 value, while the
            ' k-based blocks below need VoidRatio above it, so tinh5 for one element comes from
            ' this path or from the later Cohesion-and-VoidRatio block, never from both.
            If ud.Cohesion(phantu) > BinaryResources.GetDouble(8) And ud.VoidRatio(phantu) = BinaryResources.GetDouble(8) Then
                chesongphangang = chesongphangang & ketluanvatmin & TextDecoder.Decode("", 63159) & Math.Round(ud.Cohesion(phantu), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61838) & Math.Round(ud.VoidRatio(phantu) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60490)
                If vatmin = True Then
                    f.Add_SimpleEqual(TextDecoder.Decode("", 61675), phantu, Math.Round(ud.Cohesion(phantu), BinaryResources.GetInt(2)), s.Grade)
                    f.Add_SimpleEqual(GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 61369), "", Math.Round(AP1, BinaryResources.GetInt(2)), s.Grade & TextDecoder.Decode("", 60360))
                End If
                ' The ratio picks the formula: at or below slot 15 tinh1 is db times phi, above it
                ' the reduced formula is used; for example AP1 = 60 and Cohesion = 20 give tinh2 =
                ' 3, which is then compared with slot 15.
                tinh2 = AP1 / ud.Cohesion(phantu)
                If vatmin = True Then
                    Select Case optTruotMin
                        Case 0
                            f.Add_TwoParameterFraction(TextDecoder.Decode("", 63503), TextDecoder.Decode("", 63164), GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 61369), TextDecoder.Decode("", 63104), TextDecoder.Decode("", 63348), "", Math.Round(tinh2, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59785))
                        Case 1, 2
                            f.Add_TwoParameterFraction(TextDecoder.Decode("", 63503), TextDecoder.Decode("", 63164), GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 61369), TextDecoder.Decode("", 63104), TextDecoder.Decode("", 63348), "", Math.Round(tinh2, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60120))
                    End Select
                End If
                If tinh2 <= BinaryResources.GetDouble(15) Then
                    ' tinh3 holds db, so tinh1 here is db times phi, with the same product
                    ' appended to the summary just below.
                    tinh1 = tinh3 * phi
                    If vatmin = True Then
                        f.Add_SimpleText(TextDecoder.Decode("", 62424))
                        f.Add_TwoParameterMultiply(TextDecoder.Decode("", 61529), TextDecoder.Decode("", 60116), TextDecoder.Decode("", 61483), TextDecoder.Decode("", 62327), GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 61369), TextDecoder.Decode("", 63104), Math.Round(tinh1, BinaryResources.GetInt(2)), s.Grade, Math.Round(tinh3, BinaryResources.GetInt(2)), Math.Round(AP1, BinaryResources.GetInt(2)))
                    End If
                    chesongphangang = chesongphangang & ketluanvatmin & TextDecoder.Decode("", 58797) & Math.Round(tinh3, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60527) & Math.Round(AP1, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62302) & Math.Round(tinh1, BinaryResources.GetInt(2)) & s.Grade & TextDecoder.Decode("", 60194)
                    ' tinh1 is spread over Sosanh in three bands: below slot1·d0 it rises
                    ' linearly, above slot234·d0 it falls linearly from tinh1, and in between
                    ' tinh5 is tinh1 unchanged.
                    If Sosanh < BinaryResources.GetDouble(1) * d0 Then
                        ' ptt2 is tinh1 per slot1·d0; with tinh1 = 40 and slot1·d0 = 2, ptt2 = 20,
                        ' and Sosanh = 1 gives tinh5 = 20.
                        ptt2 = tinh1 / (BinaryResources.GetDouble(1) * d0)
                        tinh5 = ptt2 * Sosanh
                        If vatmin = True Then
                            f.Add_SimpleText(TextDecoder.Decode("", 62054))
                            f.Add_FractionTwoByOne(TextDecoder.Decode("", 60635), TextDecoder.Decode("", 58078), TextDecoder.Decode("", 60635), TextDecoder.Decode("", 60116), "", TextDecoder.Decode("", 61351), TextDecoder.Decode("", 61473), "", TextDecoder.Decode("", 57364), TextDecoder.Decode("", 63104), "", Math.Round(tinh5, BinaryResources.GetInt(2)), s.Grade)
                            f.Add_SimpleEqual(TextDecoder.Decode("", 61351), TextDecoder.Decode("", 61473), Math.Round(Sosanh, BinaryResources.GetInt(2)), s.Panel)
                        End If

                    ElseIf Sosanh > BinaryResources.GetDouble(234) * d0 Then
                        If vatmin = True Then
                            f.Add_SimpleText(TextDecoder.Decode("", 60591))
                        End If
                        ' The falling band reuses the slope from slot1·d0 rather than a slope of
                        ' its own.
                        ptt2 = tinh1 / (BinaryResources.GetDouble(1) * d0)
                        ' Taking tinh1 = 40 and ptt2 = 20 with Sosanh 0.5 above slot234·d0 gives
                        ' tinh5 = 40 − 20·0.5 = 30.
                        tinh5 = tinh1 - ptt2 * (Sosanh - BinaryResources.GetDouble(234) * d0)
                        If vatmin = True Then
                            f.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60635), TextDecoder.Decode("", 58078), TextDecoder.Decode("", 60635), TextDecoder.Decode("", 60116), TextDecoder.Decode("", 60640), TextDecoder.Decode("", 63401), TextDecoder.Decode("", 60116), TextDecoder.Decode("", 57364), TextDecoder.Decode("", 63104), Math.Round(tinh5, BinaryResources.GetInt(2)), s.Grade)
                            f.Add_SimpleEqual(TextDecoder.Decode("", 61351), TextDecoder.Decode("", 61473), Math.Round(Sosanh, BinaryResources.GetInt(2)), s.Panel)

                        End If
                        ' With isLimited True and Sosanh at or above slot442·d0, tinh5 is
                        ' recomputed as tinh1 − ptt2·(d0 − Sosanh), replacing the value just
                        ' logged; with isLimited False the falling-band value stands.
                        If isLimited = True Then
                            If Sosanh >= BinaryResources.GetDouble(442) * d0 Then
                                tinh5 = tinh1 - ptt2 * (d0 - Sosanh)
                                If vatmin = True Then
                                    f.Add_SimpleText(TextDecoder.Decode("", 63186))
                                    f.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60635), TextDecoder.Decode("", 58078), TextDecoder.Decode("", 60635), TextDecoder.Decode("", 60116), TextDecoder.Decode("", 60640), TextDecoder.Decode("", 60556), TextDecoder.Decode("", 60116), TextDecoder.Decode("", 57364), TextDecoder.Decode("", 63104), Math.Round(tinh5, BinaryResources.GetInt(2)), s.Grade)
                                End If
                            End If
                        End If
                    Else
                        ' Middle band: no scaling by Sosanh, so tinh5 equals tinh1.
                        tinh5 = tinh1
                        If vatmin = True Then
                            f.Add_SimpleEqual(TextDecoder.Decode("", 61566), TextDecoder.Decode("", 58078), Math.Round(tinh5, BinaryResources.GetInt(2)), s.Grade)
                        End If
                    End If
                    ' phimin scales whichever band value was kept, unconditionally on this path;
                    ' the Math.Max floor after the If block is applied only after this scaling.
                    tinh5 = tinh5 * phimin
                    ' This step only logs; u is shown after multiplying by slot 90 and dividing by
                    ' slot 10, and no value changes here.
                    If If(phimin = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) And vatmin = True Then
                        f.Add_SimpleText(TextDecoder.Decode("", 61883))
                        f.Add_TwoParameterMultiply(TextDecoder.Decode("", 60635), TextDecoder.Decode("", 58078), TextDecoder.Decode("", 62418) & Math.Round(u * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62351), "", TextDecoder.Decode("", 60635), TextDecoder.Decode("", 58078), Math.Round(tinh5, BinaryResources.GetInt(2)), s.Grade)
                    End If
                Else
                    ' Above the slot-15 ratio tinh1 = as1truot·(slot9 − slot230·Cohesion/AP1 +
                    ' lamTron), so a larger Cohesion relative to AP1 lowers tinh1 and lamTron
                    ' shifts the bracket additively; AP1 is the divisor, so its value depends on
                    ' optTruotMin.
                    tinh1 = as1truot * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(230) * ud.Cohesion(phantu) / AP1 + lamTron)
                    chesongphangang = chesongphangang & ketluanvatmin & TextDecoder.Decode("", 62467)
                    If vatmin = True Then
                        f.Add_ThreeParameterMerge(TextDecoder.Decode("", 60635), TextDecoder.Decode("", 60116), GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 61369), TextDecoder.Decode("", 63104), "", TextDecoder.Decode("", 60640), "", TextDecoder.Decode("", 58897), "", "", TextDecoder.Decode("", 59854), GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 59002) & GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 61369), "", "", "", Math.Round(tinh1, BinaryResources.GetInt(2)), s.Grade)
                    End If
                    ' This path has only the rising band; for Sosanh at or above slot1·d0 tinh5 is
                    ' tinh1, with no falling band and no isLimited case.
                    If Sosanh < BinaryResources.GetDouble(1) * d0 Then
                        ptt2 = tinh1 / (BinaryResources.GetDouble(1) * d0)
                        tinh5 = ptt2 * Sosanh
                        If vatmin = True Then
                            f.Add_SimpleText(TextDecoder.Decode("", 62054))
                            f.Add_FractionTwoByOne(TextDecoder.Decode("", 60635), TextDecoder.Decode("", 58078), TextDecoder.Decode("", 60635), TextDecoder.Decode("", 60116), "", TextDecoder.Decode("", 61351), TextDecoder.Decode("", 61473), "", TextDecoder.Decode("", 57364), TextDecoder.Decode("", 63104), "", Math.Round(tinh5, BinaryResources.GetInt(2)), s.Grade)
                            f.Add_SimpleEqual(TextDecoder.Decode("", 61351), TextDecoder.Decode("", 61473), Math.Round(Sosanh, BinaryResources.GetInt(2)), s.Panel)
                        End If
                    Else
                        ' Sosanh at or beyond slot1·d0 leaves tinh1 unscaled.
                        tinh5 = tinh1
                        If vatmin = True Then
                            f.Add_SimpleEqual(TextDecoder.Decode("", 60551), TextDecoder.Decode("", 58078), Math.Round(tinh5, BinaryResources.GetInt(2)), s.Grade)
                        End If
                    End If
                    ' As on the other path, phimin always scales tinh5 here, whether or not the
                    ' logging flag holds.
                    tinh5 = tinh5 * phimin
                    If If(phimin = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) And vatmin = True Then
                        f.Add_SimpleText(TextDecoder.Decode("", 60436))
                        f.Add_TwoParameterMultiply(TextDecoder.Decode("", 60635), TextDecoder.Decode("", 61121), TextDecoder.Decode("", 62418) & Math.Round(u * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62351), "", TextDecoder.Decode("", 60635), TextDecoder.Decode("", 58078), Math.Round(tinh5, BinaryResources.GetInt(2)), s.Grade)
                    End If
                End If
            End If
            ' The floor keeps tinh5 from going below the slot-8 value, for instance when the
            ' falling band or the reduced formula produces a smaller result; the summary line is
            ' added only when tinh5 is strictly above that value.
            tinh5 = Math.Max(tinh5, BinaryResources.GetDouble(8))
            If tinh5 > BinaryResources.GetDouble(8) Then
                chesongphangang = chesongphangang & ketluanvatmin & TextDecoder.Decode("", 63202) & Math.Round(tinh5, BinaryResources.GetInt(2)) & s.Grade & TextDecoder.Decode("", 60194)
                If vatmin = True Then
                    f.Add_SimpleEqual(TextDecoder.Decode("", 59657), TextDecoder.Decode("", 61121), Math.Round(tinh5, BinaryResources.GetInt(2)), s.Grade)
                End If
            End If
            ' k is set only when VoidRatio exceeds the slot-8 value, and every later use of k sits
            ' under that same test, so its Double default is never read.
            If ud.VoidRatio(phantu) > BinaryResources.GetDouble(8) Then
                If vatmin = True Then
                    f.Add_SimpleText(TextDecoder.Decode("", 59582))
                End If
                ' When u differs from the slot-8 value, k comes from EarthPressure.Coulomb_Ka with
                ' VoidRatio, slot 12, u and slot 8; the overload that takes f is called only when
                ' vatmin is True, so its steps are logged only then.
                If u <> BinaryResources.GetDouble(8) Then
                    If vatmin = True Then
                        k = EarthPressure.Coulomb_Ka(ud.VoidRatio(phantu), BinaryResources.GetDouble(12), u, BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), f)
                    Else
                        k = EarthPressure.Coulomb_Ka(ud.VoidRatio(phantu), BinaryResources.GetDouble(12), u, BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)))
                    End If
                Else
                    ' Otherwise k = (slot9 − sin x)/(slot9 + sin x) with x = VoidRatio(phantu);
                    ' because x goes to Math.Sin it is taken in radians, and only the logged
                    ' figure is rescaled by slots 90 and 10.
                    k = (BinaryResources.GetDouble(9) - Math.Sin(ud.VoidRatio(phantu))) / (BinaryResources.GetDouble(9) + Math.Sin(ud.VoidRatio(phantu)))
                    If (vatmin = True) Then
                        f.Add_SimpleEqual(TextDecoder.Decode("", 57416) & GeometryHelpers.ConfigTextTwo, phantu, Math.Round(ud.VoidRatio(phantu) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)), TextDecoder.Decode("", 62998))
                        f.Add_TwoParameterFraction(TextDecoder.Decode("", 58384), TextDecoder.Decode("", 58323), TextDecoder.Decode("", 61848) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59186), "", TextDecoder.Decode("", 62709) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59186), "", Math.Round(k, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58419))
                    End If
                End If
            End If

            If ud.VoidRatio(phantu) > BinaryResources.GetDouble(8) Then
                ' tinh4 = slot58·k·phi; for example k = 0.5 and phi = 100 give tinh4 = 50 times
                ' the slot-58 value.
                tinh4 = BinaryResources.GetDouble(58) * k * phi
                chesongphangang = chesongphangang & ketluanvatmin & TextDecoder.Decode("", 59214) & Math.Round(tinh4, BinaryResources.GetInt(2)) & s.Grade & TextDecoder.Decode("", 60194)
                If vatmin = True Then
                    f.Add_SimpleEqual(GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 61369), "", Math.Round(phi, BinaryResources.GetInt(2)), s.Grade & TextDecoder.Decode("", 60360))
                    f.Add_TwoParameterMultiply(TextDecoder.Decode("", 60635), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 58462), TextDecoder.Decode("", 60944), GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 61369), "", Math.Round(tinh4, BinaryResources.GetInt(2)), s.Grade & TextDecoder.Decode("", 62983))
                End If
                If If(phimin = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) And vatmin = True Then
                    f.Add_SimpleText(TextDecoder.Decode("", 60436))
                    f.Add_TwoParameterMultiply(TextDecoder.Decode("", 60635), TextDecoder.Decode("", 59633), TextDecoder.Decode("", 62418) & Math.Round(u * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62351), "", TextDecoder.Decode("", 60635), TextDecoder.Decode("", 58078), Math.Round(tinh5, BinaryResources.GetInt(2)), s.Grade)
                End If
                ' tinh4 is scaled by phimin only under the flag test with u equal to slot 8; in
                ' every other case it is left unscaled, whereas tinh5 on the Cohesion-only path is
                ' always scaled.
                If If(phimin = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) And u = BinaryResources.GetDouble(8) Then
                    tinh4 = tinh4 * phimin
                    If vatmin = True Then
                        f.Add_TwoParameterMultiply(TextDecoder.Decode("", 60635), TextDecoder.Decode("", 59633), TextDecoder.Decode("", 61483), TextDecoder.Decode("", 57900), TextDecoder.Decode("", 60635), TextDecoder.Decode("", 59633), Math.Round(tinh4, BinaryResources.GetInt(2)), s.Grade & TextDecoder.Decode("", 57619))
                    End If
                End If
            End If

            ' With both VoidRatio and Cohesion above the slot-8 value, tinh5 is replaced, not
            ' added to, and this value is not passed through the earlier Math.Max floor.
            If ud.VoidRatio(phantu) > BinaryResources.GetDouble(8) And ud.Cohesion(phantu) > BinaryResources.GetDouble(8) Then
                If If(phimin = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) And u = BinaryResources.GetDouble(8) Then
                    ' Under the flag and u test k is divided by phimin before the root; for
                    ' example Cohesion = 10, k = 0.36 and phimin = 1 give 10·0.6 = 6 times the
                    ' slot-192 value.
                    tinh5 = BinaryResources.GetDouble(192) * ud.Cohesion(phantu) * Math.Sqrt(k / phimin)
                    If vatmin = True Then
                        f.Add_SimpleText(TextDecoder.Decode("", 58490))
                        f.Add_SimpleEqual(TextDecoder.Decode("", 61121), phantu, Math.Round(ud.Cohesion(phantu), BinaryResources.GetInt(2)), s.Grade)
                        f.Add_TwoParameterFraction(TextDecoder.Decode("", 58384), TextDecoder.Decode("", 58589), TextDecoder.Decode("", 58384), TextDecoder.Decode("", 60944), TextDecoder.Decode("", 61483), TextDecoder.Decode("", 58500), Math.Round(k / phimin, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58419))
                        f.Add_ThreeParameterMerge(TextDecoder.Decode("", 60635), TextDecoder.Decode("", 63095), TextDecoder.Decode("", 59045), "", "", "", "", TextDecoder.Decode("", 61121), "", "", "", TextDecoder.Decode("", 58384), TextDecoder.Decode("", 58589), TextDecoder.Decode("", 61422), "", Math.Round(tinh5, BinaryResources.GetInt(2)), s.Grade)
                    End If
                Else
                    ' Without that test the root is of k alone, so phimin has no effect on this
                    ' term.
                    tinh5 = BinaryResources.GetDouble(192) * ud.Cohesion(phantu) * Math.Sqrt(k)
                    If vatmin = True Then
                        f.Add_SimpleText(TextDecoder.Decode("", 58490))
                        f.Add_SimpleEqual(TextDecoder.Decode("", 61121), phantu, Math.Round(ud.Cohesion(phantu), BinaryResources.GetInt(2)), s.Grade)
                        f.Add_ThreeParameterMerge(TextDecoder.Decode("", 60635), TextDecoder.Decode("", 63095), TextDecoder.Decode("", 59045), "", "", "", "", TextDecoder.Decode("", 61121), "", "", "", TextDecoder.Decode("", 58384), TextDecoder.Decode("", 60944), TextDecoder.Decode("", 61422), "", Math.Round(tinh5, BinaryResources.GetInt(2)), s.Grade)
                    End If
                End If
            End If

            ' Summary lines for the final tinh5 and tinh4 are added only when each is strictly
            ' above the slot-8 value, so a skipped or zero-floored term leaves no line.
            If tinh5 > BinaryResources.GetDouble(8) Then
                chesongphangang = chesongphangang & ketluanvatmin & TextDecoder.Decode("", 63202) & Math.Round(tinh5, BinaryResources.GetInt(2)) & s.Grade & TextDecoder.Decode("", 60194)
            End If
            If tinh4 > BinaryResources.GetDouble(8) Then
                chesongphangang = chesongphangang & ketluanvatmin & TextDecoder.Decode("", 59275) & Math.Round(tinh4, BinaryResources.GetInt(2)) & s.Grade & TextDecoder.Decode("", 60194)
            End If
            ' Both branches give the larger of tinh4 + tinh5 and the slot-8 value, so the returned
            ' sum never falls below that value even if a term is below it.
            If tinh4 > BinaryResources.GetDouble(8) And ud.Cohesion(phantu) > BinaryResources.GetDouble(8) Then
                as1 = Math.Max(tinh4 + tinh5, BinaryResources.GetDouble(8))
            Else
                as1 = tinh4 + tinh5
                as1 = Math.Max(as1, BinaryResources.GetDouble(8))
            End If
            ' The logged total uses the rounded as1, while the full-precision value is returned.
            If vatmin = True Then
                f.Add_TwoParameterAdd(TextDecoder.Decode("", 62523), TextDecoder.Decode("", 63502), TextDecoder.Decode("", 60635), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60635), TextDecoder.Decode("", 61121), Math.Round(as1, BinaryResources.GetInt(2)), s.Grade & TextDecoder.Decode("", 63428))
            End If

            ' The total line is appended on every call that passed the d0 test, even when as1 sits
            ' at the floor.
            chesongphangang = chesongphangang & ketluanvatmin & TextDecoder.Decode("", 57713) & Math.Round(as1, BinaryResources.GetInt(2)) & s.Grade & TextDecoder.Decode("", 60194)
        End If

        ' Returns the floored sum, or the untouched starting value when d0 matched slot 8.
        Return as1
    End Function

End Module
