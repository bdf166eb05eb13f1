' Computes lateral earth-pressure coefficients from friction and geometry angles, and fills a soil
' layer's statistical settings with fixed values. Every constant is read from BinaryResources by
' index. Each coefficient has a plain overload and a second one that takes a FractionBuilder and
' appends text, equalities and fractions describing the same calculation as it runs, so the two
' overloads of each pair must keep identical arithmetic. Angles are converted to the working unit
' unless the caller says they already are, then clamped against Phi before the closed-form
' expression is evaluated. The routines work on their arguments and local copies; the only objects
' written are the SoilLayer2 passed to the settings routine and the builder passed to the
' reporting overloads.
Partial Module EarthPressure

    ''' <summary>
    ''' Overwrites every listed statistical field of Stat with a fixed resource value, so earlier
    ''' values of these fields are lost.
    ''' </summary>
    Public Sub Statistical_SetStandardSoilParam(ByRef Stat As SoilLayer2)
        Stat.Use_Percentages = CBool(BinaryResources.GetInt(0))
        Stat.STD_Fr = BinaryResources.GetDouble(60)
        Stat.STD_c = BinaryResources.GetDouble(60)
        Stat.STD_Su = BinaryResources.GetDouble(60)
        ' E and K take the index-85 value, while the other five standard deviations share the
        ' index-60 value.
        Stat.STD_E = BinaryResources.GetDouble(85)
        Stat.STD_K = BinaryResources.GetDouble(85)
        Stat.STD_Rur = BinaryResources.GetDouble(60)
        Stat.STD_mE = BinaryResources.GetDouble(60)


        ' Every lower limit takes the same index-453 value.
        Stat.LIMmD_c = BinaryResources.GetDouble(453)
        Stat.LIMmD_E = BinaryResources.GetDouble(453)
        Stat.LIMmD_Fr = BinaryResources.GetDouble(453)
        Stat.LIMmD_K = BinaryResources.GetDouble(453)
        Stat.LIMmD_mE = BinaryResources.GetDouble(453)
        Stat.LIMmD_Rur = BinaryResources.GetDouble(453)
        Stat.LIMmD_Su = BinaryResources.GetDouble(453)

        ' Unlike the other upper limits, c takes the index-453 value that the lower limits use;
        ' the rest take index 60.
        Stat.LIMmU_c = BinaryResources.GetDouble(453)
        Stat.LIMmU_E = BinaryResources.GetDouble(60)
        Stat.LIMmU_Fr = BinaryResources.GetDouble(60)
        Stat.LIMmU_K = BinaryResources.GetDouble(60)
        Stat.LIMmU_mE = BinaryResources.GetDouble(60)
        Stat.LIMmU_Rur = BinaryResources.GetDouble(60)
        Stat.LIMmU_Su = BinaryResources.GetDouble(60)


        ' All seven VAR flags and Use_Percentages come from the same integer, so they are always
        ' True together or False together, since CBool maps any non-zero value to True.
        Stat.VAR_C = CBool(BinaryResources.GetInt(0))
        Stat.VAR_E = CBool(BinaryResources.GetInt(0))
        Stat.VAR_FR = CBool(BinaryResources.GetInt(0))
        Stat.VAR_K = CBool(BinaryResources.GetInt(0))
        Stat.VAR_mE = CBool(BinaryResources.GetInt(0))
        Stat.VAR_Rur = CBool(BinaryResources.GetInt(0))
        Stat.VAR_Su = CBool(BinaryResources.GetInt(0))
    End Sub

    ''' <summary>
    ''' Converts Phi by the ratio of the AngleScale and index-90 resources, then returns (k − sin
    ''' ff)/(k + sin ff), where k is the index-9 resource. ff is a local copy, so the caller's Phi
    ''' is never changed despite ByRef. Unlike the two-argument overload, this one always applies
    ''' the conversion.
    ''' </summary>
    Public Function Rankine_Ka(ByRef Phi As Double) As Double
        Dim ff = Phi * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)
        Try
            Rankine_Ka = (BinaryResources.GetDouble(9) - Math.Sin(ff)) / (BinaryResources.GetDouble(9) + Math.Sin(ff))
        Catch ex As Exception
            Rankine_Ka = BinaryResources.GetDouble(8)
        End Try
    End Function
    ''' <summary>
    ''' Applies the index-242 factor only when User_Radiants is False; when it is True, Phi is used
    ''' as given.
    ''' </summary>
    Public Function Rankine_Ka(ByRef Phi As Double, ByRef User_Radiants As Boolean) As Double
        Dim ff = Phi
        If User_Radiants = False Then
            ff *= BinaryResources.GetDouble(242)
        End If
        Try
            Rankine_Ka = (BinaryResources.GetDouble(9) - Math.Sin(ff)) / (BinaryResources.GetDouble(9) + Math.Sin(ff))
        Catch ex As Exception
            Rankine_Ka = BinaryResources.GetDouble(8)
        End Try
    End Function


    ''' <summary>
    ''' Uses the same conversion as the one-argument Rankine_Ka but swaps the signs of sin ff, so
    ''' for the same Phi the two results are reciprocals. With k = 2 and sin ff = 0.5, Ka = 1.5/2.5
    ''' = 0.6 and Kp = 2.5/1.5 ≈ 1.667.
    ''' </summary>
    Public Function Rankine_Kp(ByRef Phi As Double) As Double
        Dim ff = Phi * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)
        Try
            Rankine_Kp = (BinaryResources.GetDouble(9) + Math.Sin(ff)) / (BinaryResources.GetDouble(9) - Math.Sin(ff))
        Catch ex As Exception
            Rankine_Kp = BinaryResources.GetDouble(8)
        End Try
    End Function
    ''' <summary>
    ''' Mirrors the two-argument Rankine_Ka, converting only when User_Radiants is False, and
    ''' returns the reciprocal of its result for the same inputs.
    ''' </summary>
    Public Function Rankine_Kp(ByRef Phi As Double, ByRef User_Radiants As Boolean) As Double
        Dim ff = Phi
        If User_Radiants = False Then
            ff *= BinaryResources.GetDouble(242)
        End If
        Try
            Rankine_Kp = (BinaryResources.GetDouble(9) + Math.Sin(ff)) / (BinaryResources.GetDouble(9) - Math.Sin(ff))
        Catch ex As Exception
            Rankine_Kp = BinaryResources.GetDouble(8)
        End Try
    End Function


    ''' <summary>
    ''' Parameters are ByVal, so the conversion and clamping below change only local copies. Delta
    ''' enters through sin² Delta and sin(Delta − Alfa), so a Delta equal to Alfa, or to a multiple
    ''' of a half turn, zeroes the denominator. Because Double arithmetic does not throw, that gives
    ''' an infinite or NaN result rather than an exception.
    ''' </summary>
    Public Function Coulomb_Ka(Phi As Double, Delta As Double, Beta As Double, Alfa As Double, User_Radiants As Boolean, Vertical As Boolean) As Double
        If User_Radiants = False Then
            Phi *= BinaryResources.GetDouble(242)
            Alfa *= BinaryResources.GetDouble(242)
            Delta *= BinaryResources.GetDouble(242)
            Beta *= BinaryResources.GetDouble(242)
        End If
        ' Beta is clamped by its sign relative to the index-8 threshold: below it, Beta is raised
        ' to no less than −Phi; otherwise it is lowered to no more than Phi. With Phi = 0.5, a
        ' Beta of 0.7 reaching the Else branch becomes 0.5, so sin(Phi − Beta) is zero rather than
        ' negative.
        If Beta < BinaryResources.GetDouble(8) Then
            Beta = Math.Max(Beta, -Phi)
        Else
            Beta = Math.Min(Beta, Phi)
        End If

        ' Alfa gets only an upper cap at Phi; a negative Alfa passes through unchanged.
        Alfa = Math.Min(Alfa, Phi)

        ' sin²(Delta + Phi) is divided by sin² Delta, sin(Delta − Alfa) and the bracket (k + root)
        ' raised to the Eleven resource power, where k is the index-9 value. The root argument
        ' uses the clamped Beta and Alfa. A negative root argument makes Math.Sqrt return NaN,
        ' which carries through to the result.
        Coulomb_Ka = Math.Sin(Delta + Phi) * Math.Sin(Delta + Phi) / (Math.Sin(Delta) * Math.Sin(Delta) * Math.Sin(Delta - Alfa) * Math.Pow((BinaryResources.GetDouble(9) + Math.Sqrt((Math.Sin(Phi + Alfa) * Math.Sin(Phi - Beta)) / (Math.Sin(Delta - Alfa) * Math.Sin(Delta + Beta)))), BinaryResources.GetDouble(Eleven)))


        ' The Vertical factor sin(Delta − Alfa) is applied last, to the full expression.
        If Vertical = True Then Coulomb_Ka *= Math.Sin(Delta - Alfa)
    End Function

    ''' <summary>
    ''' Uses the same arithmetic as the plain overload, so the returned value matches it for equal
    ''' inputs. Meanwhile FR receives the angles and intermediate results in the order they are
    ''' computed.
    ''' </summary>
    Public Function Coulomb_Ka(Phi As Double, Delta As Double, Beta As Double, Alfa As Double, User_Radiants As Boolean, Vertical As Boolean, ByRef FR As FormulaFormatting.FractionBuilder) As Double
        If User_Radiants = False Then
            Phi *= BinaryResources.GetDouble(242)
            Alfa *= BinaryResources.GetDouble(242)
            Delta *= BinaryResources.GetDouble(242)
            Beta *= BinaryResources.GetDouble(242)
        End If

        With FR
            .Add_SimpleText(TextDecoder.Decode("Per ricavare il coefficiente di spinta attiva secondo Coulomb è necessario considerare un cuneo di terreno di peso, W, delimitato a tergo dal piano verticale contenente lo spigolo del muro e dalla superficie libera del terreno e caratterizzato, in corrispondenza del profilo del muro, dalle seguenti pendenze:", 59669))

            ' Each displayed angle is converted back by multiplying by the index-90 resource and
            ' dividing by AngleScale, then rounded to GetInt(2) places. This back-conversion is
            ' applied whether or not User_Radiants was True.
            .Add_SimpleEqual(TextDecoder.Decode("", 61315) & GeometryHelpers.CaptionText, "", CStr(Math.Round(Delta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale), BinaryResources.GetInt(2))), TextDecoder.Decode("", 57940))
            .Add_SimpleEqual(TextDecoder.Decode("", 58828) & GeometryHelpers.ConfigTextTwo, "", CStr(Math.Round(Phi * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale), BinaryResources.GetInt(2))), TextDecoder.Decode("", 57940))
            .Add_SimpleEqual(TextDecoder.Decode("", 59256) & GeometryHelpers.ConfigTextTen, "", CStr(Math.Round(Alfa * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale), BinaryResources.GetInt(2))), TextDecoder.Decode("", 57940))
            .Add_SimpleEqual(TextDecoder.Decode("", 63170) & GeometryHelpers.ConfigTextSeven, "", CStr(Math.Round(Beta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale), BinaryResources.GetInt(2))), TextDecoder.Decode("", 57940))
            ' Repeats the plain overload's clamping and appends Beta a second time afterwards, so
            ' the report shows Beta before and after clamping. The two branches differ only in the
            ' trailing decoded text.
            If Beta < BinaryResources.GetDouble(8) Then
                Beta = Math.Max(Beta, -Phi)
                .Add_SimpleEqual(TextDecoder.Decode("", 63170) & GeometryHelpers.ConfigTextSeven, "", CStr(Math.Round(Beta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale), BinaryResources.GetInt(2))), TextDecoder.Decode("", 60892))
            Else
                Beta = Math.Min(Beta, Phi)
                .Add_SimpleEqual(TextDecoder.Decode("", 63170) & GeometryHelpers.ConfigTextSeven, "", CStr(Math.Round(Beta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale), BinaryResources.GetInt(2))), TextDecoder.Decode("", 62113))
            End If
        End With

        ' Alfa is capped after all the angle steps are appended, so no displayed angle shows the
        ' capped Alfa.
        Alfa = Math.Min(Alfa, Phi)
        Coulomb_Ka = Math.Sin(Delta + Phi) * Math.Sin(Delta + Phi) / (Math.Sin(Delta) * Math.Sin(Delta) * Math.Sin(Delta - Alfa) * Math.Pow((BinaryResources.GetDouble(9) + Math.Sqrt((Math.Sin(Phi + Alfa) * Math.Sin(Phi - Beta)) / (Math.Sin(Delta - Alfa) * Math.Sin(Delta + Beta)))), BinaryResources.GetDouble(Eleven)))
        ' These eight arrays are the slot arguments of Add_FractionGeneric. The first four are
        ' sized by GetInt(3) and the last four by GetInt(Fifteen). Only stringa0, stringa4 and
        ' stringa6 receive text, at slots GetInt(0) to GetInt(3), which must lie inside the bounds
        ' or the assignment throws IndexOutOfRangeException.
        Dim stringa(BinaryResources.GetInt(3) - 1) As String
        Dim stringa0(BinaryResources.GetInt(3) - 1) As String
        Dim stringa1(BinaryResources.GetInt(3) - 1) As String
        Dim stringa2(BinaryResources.GetInt(3) - 1) As String
        Dim stringa3(BinaryResources.GetInt(Fifteen) - 1) As String
        Dim stringa4(BinaryResources.GetInt(Fifteen) - 1) As String
        Dim stringa5(BinaryResources.GetInt(Fifteen) - 1) As String
        Dim stringa6(BinaryResources.GetInt(Fifteen) - 1) As String

        stringa0(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62402) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 60745) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60880)
        ' Slot GetInt(0) copies slot GetInt(1), so slot GetInt(1) must be filled first for both to
        ' hold the same text.
        stringa0(BinaryResources.GetInt(0)) = stringa0(BinaryResources.GetInt(1))

        stringa4(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58922) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 57995)
        stringa6(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57421)
        stringa4(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62402) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 59229) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59564)
        stringa4(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60490) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60745) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 62118) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59229) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59199) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 59229) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 62118) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 57747) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 57995)
        stringa6(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58941)
        stringa4(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62118)
        stringa6(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 57421)

        With FR
            ' The fraction is appended with the coefficient rounded before the Vertical factor is
            ' applied. The multiply step below then shows the adjusted value.
            .Add_FractionGeneric(TextDecoder.Decode("", 59611), TextDecoder.Decode("", 59024), stringa, stringa0, stringa1, stringa2, stringa3, stringa4, stringa5, stringa6, CStr(Math.Round(Coulomb_Ka, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62037))
            If Vertical = True Then
                Coulomb_Ka *= Math.Sin(Delta - Alfa)
                .Add_TwoParameterMultiply(TextDecoder.Decode("", 61440), TextDecoder.Decode("", 61439), TextDecoder.Decode("", 61440), TextDecoder.Decode("", 61459), TextDecoder.Decode("", 62402) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 59229) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 60880), "", CStr(Math.Round(Coulomb_Ka, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59928))
            End If
        End With

    End Function
    ''' <summary>
    ''' All eight parameters are ByRef, but each is only read or copied into a local, so the
    ''' caller's variables are not changed. The angles are remapped: Delta becomes Alfa1, Alfa
    ''' becomes Beta1, and Beta feeds Alfa2 = BaseAngle resource − Beta. Delta1 is derived from qs
    ''' and Sigmas rather than taken from an argument.
    ''' </summary>
    Public Function Coulomb_Kp(ByRef Phi As Double, ByRef Delta As Double, ByRef Beta As Double, ByRef Alfa As Double, ByRef User_Radiants As Boolean, ByRef Vertical As Boolean, ByRef qs As Double, ByRef Sigmas As Double) As Double
        Dim Phi1 = Phi
        Dim Alfa1 = Delta
        Dim Beta1 = Alfa
        Dim Delta1 As Double
        Try
            ' Delta1 = atan|qs/(k − Sigmas)|, so it lies between zero and a quarter turn. When
            ' Sigmas equals k and qs is non-zero, the division gives an infinity and Math.Atan
            ' returns a quarter turn; if qs is also zero, the result is NaN.
            Delta1 = Math.Atan(Math.Abs(qs / (BinaryResources.GetDouble(9) - Sigmas)))
        Catch ex As Exception
            Delta1 = BinaryResources.GetDouble(8)
        End Try

        ' Alfa2 is first computed as if Beta were already in the working unit. When User_Radiants
        ' is False, it is recomputed with Beta scaled by AngleScale over the index-90 resource,
        ' rather than by the index-242 factor applied to the other three angles. Delta1 is never
        ' converted.
        Dim Alfa2 = BinaryResources.GetDouble(BaseAngle) - Beta
        If User_Radiants = False Then
            Alfa2 = BinaryResources.GetDouble(BaseAngle) - Beta * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)
            Phi1 *= BinaryResources.GetDouble(242)
            Alfa1 *= BinaryResources.GetDouble(242)
            Beta1 *= BinaryResources.GetDouble(242)
        End If
        ' Alfa1, taken from the Delta argument, is clamped to ±Phi1 by its sign relative to the
        ' index-8 threshold. Beta1, taken from the Alfa argument, gets only an upper cap, as Alfa
        ' does in Coulomb_Ka.
        If Alfa1 < BinaryResources.GetDouble(8) Then
            Alfa1 = Math.Max(Alfa1, -Phi1)
        Else
            Alfa1 = Math.Min(Alfa1, Phi1)
        End If
        Beta1 = Math.Min(Beta1, Phi1)


        ' The numerator cos(Alfa2 + Phi1 − Delta1) and the factor cos(Alfa2) are both raised to
        ' the Eleven resource power. The bracket takes k minus the root, where Coulomb_Ka takes k
        ' plus it.
        Coulomb_Kp = Math.Cos(Alfa2 + Phi1 - Delta1) ^ BinaryResources.GetDouble(Eleven) / ((Math.Cos(Alfa2)) ^ BinaryResources.GetDouble(Eleven) * Math.Cos(Delta1) * Math.Cos(Beta1 - Alfa2 + Delta1) * Math.Pow((BinaryResources.GetDouble(9) - Math.Sqrt((Math.Sin(Phi1 + Beta1) * Math.Sin(Phi1 + Alfa1 - Delta1)) / (Math.Cos(Beta1 - Alfa2 + Delta1) * Math.Cos(Alfa1 - Alfa2)))), BinaryResources.GetDouble(Eleven)))

        ' A NaN, whether from a negative root argument or from 0/0, is replaced by the index-9
        ' resource value; infinities are left as they are.
        If Double.IsNaN(Coulomb_Kp) Then Coulomb_Kp = BinaryResources.GetDouble(9)
        ' The (k − Sigmas) factor is skipped only when Sigmas exactly equals the index-8 value.
        If Not Sigmas = BinaryResources.GetDouble(8) Then Coulomb_Kp *= (BinaryResources.GetDouble(9) - Sigmas)

        ' The Vertical factor cos(Beta1 − Alfa2) is applied after the Sigmas factor, so both
        ' multiply the result when both apply.
        If Vertical = True Then Coulomb_Kp *= Math.Cos(-Alfa2 + Beta1)
    End Function
    ''' <summary>
    ''' Uses the same arithmetic as the plain Coulomb_Kp, appending steps to FR along the way.
    ''' </summary>
    Public Function Coulomb_Kp(ByRef Phi As Double, ByRef Delta As Double, ByRef Beta As Double, ByRef Alfa As Double, ByRef User_Radiants As Boolean, ByRef Vertical As Boolean, ByRef qs As Double, ByRef Sigmas As Double, ByRef FR As FormulaFormatting.FractionBuilder) As Double
        Dim Phi1 = Phi
        Dim Alfa1 = Delta
        Dim Beta1 = Alfa
        Dim Delta1 As Double
        ' The Delta1 step is appended inside the Try, rounded to GetInt(3) places. If the
        ' computation or the Add call throws, Delta1 falls back to the index-8 value and no Delta1
        ' step appears.
        Try
            Delta1 = Math.Atan(Math.Abs(qs / (BinaryResources.GetDouble(9) - Sigmas)))
            With FR
                .Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.CaptionText, TextDecoder.Decode("", 63606), TextDecoder.Decode("", 62603), "", "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58667), TextDecoder.Decode("", 57822) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58521), CStr(Math.Round(Delta1 * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale), BinaryResources.GetInt(3))), TextDecoder.Decode("", 63188))
            End With

        Catch ex As Exception
            Delta1 = BinaryResources.GetDouble(8)
        End Try

        Dim Alfa2 = BinaryResources.GetDouble(BaseAngle) - Beta
        If User_Radiants = False Then
            Alfa2 = BinaryResources.GetDouble(BaseAngle) - Beta * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)
            Phi1 *= BinaryResources.GetDouble(242)
            Alfa1 *= BinaryResources.GetDouble(242)
            Beta1 *= BinaryResources.GetDouble(242)
        End If
        If Alfa1 < BinaryResources.GetDouble(8) Then
            Alfa1 = Math.Max(Alfa1, -Phi1)
        Else
            Alfa1 = Math.Min(Alfa1, Phi1)
        End If
        Beta1 = Math.Min(Beta1, Phi1)
        With FR
            ' Alfa2 is shown after the unit branch, so it reflects the recomputed value when
            ' User_Radiants is False.
            .Add_SimpleEqual(TextDecoder.Decode("", 57948) & GeometryHelpers.ConfigTextThirteen, "", CStr(Math.Round(Alfa2 * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale), BinaryResources.GetInt(2))), TextDecoder.Decode("", 63188))
        End With
        Coulomb_Kp = Math.Cos(Alfa2 + Phi1 - Delta1) ^ BinaryResources.GetDouble(Eleven) / ((Math.Cos(Alfa2)) ^ BinaryResources.GetDouble(Eleven) * Math.Cos(Delta1) * Math.Cos(Beta1 - Alfa2 + Delta1) * Math.Pow((BinaryResources.GetDouble(9) - Math.Sqrt((Math.Sin(Phi1 + Beta1) * Math.Sin(Phi1 + Alfa1 - Delta1)) / (Math.Cos(Beta1 - Alfa2 + Delta1) * Math.Cos(Alfa1 - Alfa2)))), BinaryResources.GetDouble(Eleven)))
        If Double.IsNaN(Coulomb_Kp) Then Coulomb_Kp = BinaryResources.GetDouble(9)
        If Not Sigmas = BinaryResources.GetDouble(8) Then Coulomb_Kp *= (BinaryResources.GetDouble(9) - Sigmas)

        ' These are the slot arrays for Add_FractionGeneric. stringa4 and stringa6 are written at
        ' GetInt(Fifteen) and GetInt(Sixteen), so the arrays sized by GetInt(Seventeen) must be
        ' long enough for those indices.
        Dim stringa(BinaryResources.GetInt(Fifteen) - 1) As String
        Dim stringa0(BinaryResources.GetInt(Fifteen) - 1) As String
        Dim stringa1(BinaryResources.GetInt(Fifteen) - 1) As String
        Dim stringa2(BinaryResources.GetInt(Fifteen) - 1) As String
        Dim stringa3(BinaryResources.GetInt(Seventeen) - 1) As String
        Dim stringa4(BinaryResources.GetInt(Seventeen) - 1) As String
        Dim stringa5(BinaryResources.GetInt(Seventeen) - 1) As String
        Dim stringa6(BinaryResources.GetInt(Seventeen) - 1) As String

        stringa0(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63534)
        stringa2(BinaryResources.GetInt(1)) = TextDecoder.Decode("^2 · ⍺", 60315)
        stringa0(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58850) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57704) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 59576) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 58332)
        stringa0(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextSeven
        stringa1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58521)
        stringa0(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60368)

        stringa4(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63534)
        stringa6(BinaryResources.GetInt(1)) = TextDecoder.Decode("^2 · ⍺", 60315)
        stringa4(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58850) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 60368)
        stringa4(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63534)
        stringa6(BinaryResources.GetInt(3)) = ""
        stringa4(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58850) & GeometryHelpers.CaptionText
        stringa5(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63606)
        stringa4(BinaryResources.GetInt(Fifteen)) = TextDecoder.Decode("", 62087) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59576) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 57704) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 61988)
        stringa6(BinaryResources.GetInt(Fifteen)) = TextDecoder.Decode("", 59830)
        stringa4(BinaryResources.GetInt(Sixteen)) = TextDecoder.Decode("", 62331)
        stringa6(BinaryResources.GetInt(Sixteen)) = TextDecoder.Decode("^2 · ⍺", 60315)

        With FR
            ' The fraction shows Coulomb_Kp after the NaN replacement and the Sigmas factor, but
            ' before the Vertical factor.
            .Add_FractionGeneric(TextDecoder.Decode("", 58428), TextDecoder.Decode("", 60776), stringa, stringa0, stringa1, stringa2, stringa3, stringa4, stringa5, stringa6, CStr(Math.Round(Coulomb_Kp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60732))
        End With
        ' qp recomputes the radicand of the square root in the Kp expression only for display,
        ' rounded to GetInt(Fifteen) places. It plays no part in the returned value.
        Dim qp = Math.Sin(Phi1 + Beta1) * Math.Sin(Phi1 + Alfa1 - Delta1) / (Math.Cos(Beta1 - Alfa2 + Delta1) * Math.Cos(Alfa1 - Alfa2))
        With FR
            .Add_TwoParameterFraction(TextDecoder.Decode("", 61465), "", TextDecoder.Decode("", 60138) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 57704) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63340) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57704) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59576) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 58686), "", TextDecoder.Decode("", 58156) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59576) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 62373) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59576) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 60368), "", CStr(Math.Round(qp, BinaryResources.GetInt(Fifteen))), TextDecoder.Decode("", 62968))
            If Vertical = True Then
                ' The Vertical factor is applied after qp and the fraction are shown, so the
                ' multiply step displays the final returned value.
                Coulomb_Kp *= Math.Cos(-Alfa2 + Beta1)
                .Add_TwoParameterMultiply(TextDecoder.Decode("", 61706), TextDecoder.Decode("", 59684), TextDecoder.Decode("", 58156) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59576) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 60368), "", TextDecoder.Decode("", 61388), TextDecoder.Decode("", 61556), CStr(Math.Round(Coulomb_Kp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62968))
            End If
        End With

    End Function

End Module
