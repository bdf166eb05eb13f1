''' <summary>
''' Computes and documents earth-pressure coefficients for soil layers. The passive routine converts
''' its angles to radians when asked and derives two arc-cosine terms. It feeds them into an
''' exponential closed form and records each intermediate value through a formula builder in
''' evaluation order, so the printed steps and the returned number come from the same locals. The
''' two summary builders place text in fixed array slots and differ only in their decoded fragments.
''' The reset routines write Rankine coefficients back onto layer objects, choosing friction angles
''' by soil type.
''' </summary>
Friend Module EarthPressure

    ''' <summary>
    ''' Where these constants appear in the module they are keys passed to BinaryResources.GetInt or
    ''' GetDouble, so the looked-up value, not the constant, enters the arithmetic, array sizes and
    ''' slot positions.
    ''' </summary>
    Public Const ZeroIndex As Integer = 0
    Public Const TwoIndex As Integer = 2
    Public Const DefaultCodeTwo As Integer = 2
    Public Const Eleven As Integer = 11
    Public Const BaseAngle As Integer = 12
    ''' <summary>
    ''' These keys are shared by unrelated code: they fix the array size and slot positions in both
    ''' summary builders, while ActiveEarthPressureRowIndex also caps the kh blocks and
    ''' ElementCount22 picks the file number in the Butee table lookup, so changing one moves all of
    ''' these together.
    ''' </summary>
    Public Const ActiveEarthPressureRowIndex As Integer = 21
    Public Const ElementCount22 As Integer = 22
    Public Const ActiveCoefficientRowIndex As Integer = 23

    ''' <summary>
    ''' The ByRef parameters are only read, never assigned; the working copies phi, textAngle, fi_d
    ''' and beta hold the raw inputs and are replaced by radian values only when inRadians is False.
    ''' </summary>
    Public Function ComputeEc7KpOrr(ByRef phiAngle As Double, ByRef slopeAngle As Double, ByRef wallAngle As Double, ByRef wallFrictionAngle As Double, ByRef inRadians As Boolean, ByRef skipCosineFactor As Boolean, ByRef formula As FormulaFormatting.FractionBuilder) As Double
        Dim Kp As Double
        Dim phi As Double = phiAngle
        Dim textAngle As Double = slopeAngle
        Dim fi_d As Double = wallFrictionAngle
        ' The BaseAngle resource is subtracted unconverted in both branches; only wallAngle ever
        ' goes through ToRadians.
        Dim beta As Double = BinaryResources.GetDouble(BaseAngle) - wallAngle
        If inRadians = False Then
            phi = GeometryHelpers.ToRadians(phiAngle)
            textAngle = GeometryHelpers.ToRadians(textAngle)
            fi_d = GeometryHelpers.ToRadians(fi_d)
            beta = BinaryResources.GetDouble(BaseAngle) - GeometryHelpers.ToRadians(wallAngle)
        End If
        ' halfFactor must scale E_act and E_pas alike, because the exponent uses their difference
        ' and each sine term uses one of them scaled by the Eleven resource.
        Dim halfFactor As Double = CDbl(BinaryResources.GetDouble(Seventeen))
        Dim E_act As Double
        Dim E_pas As Double
        ' Both arc-cosine arguments divide by Math.Sin(phi), so phi of zero yields infinity or NaN
        ' rather than an exception. Example: phi 30° and slope 15° give -0.2588 / 0.5 = -0.5176
        ' here, and a wall friction angle of 20° gives 0.3420 / 0.5 = 0.6840 for E_pas.
        E_act = halfFactor * (GeometryHelpers.ArcCos(-Math.Sin(textAngle) / Math.Sin(phi)) - phi - textAngle)
        E_pas = halfFactor * (GeometryHelpers.ArcCos(Math.Sin(fi_d) / Math.Sin(phi)) - phi - fi_d)
        Dim steps As FormulaFormatting.FractionBuilder = formula
        ' Shown values are rounded to GetInt(2) decimals while the arithmetic keeps full
        ' precision.
        steps.Add_SimpleText(TextDecoder.Decode("", 62772))
        steps.Add_TwoParameterFraction(TextDecoder.Decode("", 60118), TextDecoder.Decode("", 61240),
         TextDecoder.Decode("", 60326) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 61218), "",
         TextDecoder.Decode("", 61868) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61218), "",
         CStr(Math.Round(-Math.Sin(textAngle) / Math.Sin(phi), BinaryResources.GetInt(2))), TextDecoder.Decode("", 61801))
        steps.Add_TwoParameterFraction(TextDecoder.Decode("", 60118), TextDecoder.Decode("", 58963),
         TextDecoder.Decode("", 61868) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 61218), "",
         TextDecoder.Decode("", 61868) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61218), "",
         CStr(Math.Round(Math.Sin(fi_d) / Math.Sin(phi), BinaryResources.GetInt(2))), TextDecoder.Decode("", 61801))
        steps.Add_ThreeParameterMerge(TextDecoder.Decode("", 62806), TextDecoder.Decode("", 59860), TextDecoder.Decode("", 60719), TextDecoder.Decode("", 61240), "", "", "",
         TextDecoder.Decode("", 59912) & GeometryHelpers.ConfigTextTwo, "", "", "",
         TextDecoder.Decode("", 59912) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 61218), "", "", "",
         CStr(Math.Round(E_act, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61801))
        steps.Add_ThreeParameterMerge(TextDecoder.Decode("", 62806), TextDecoder.Decode("", 62670), TextDecoder.Decode("", 60719), TextDecoder.Decode("", 58963), "", "", "",
         GeometryHelpers.ConfigTextTwo, "", "", "",
         TextDecoder.Decode("", 59912) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 61218), "", "", "",
         CStr(Math.Round(E_pas, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61801))
        ' The exponent sum shown is recomputed from the locals, not taken from the Kp line, so a
        ' change to the exponent in Kp must be repeated here or the printed step will disagree
        ' with the result.
        steps.Add_FourParameterAdd(TextDecoder.Decode("", 62806), TextDecoder.Decode("", 61240), TextDecoder.Decode("", 62806), TextDecoder.Decode("", 59860), "", TextDecoder.Decode("", 58852), GeometryHelpers.CaptionText, "", "", TextDecoder.Decode("", 59912),
         TextDecoder.Decode("", 62806), TextDecoder.Decode("", 62670), "", TextDecoder.Decode("", 59912), GeometryHelpers.ConfigTextThirteen, "", "",
         Math.Round(E_act, BinaryResources.GetInt(2)), Math.Round(textAngle, BinaryResources.GetInt(2)), Math.Round(E_pas, BinaryResources.GetInt(2)), Math.Round(beta, BinaryResources.GetInt(2)),
         CStr(Math.Round(E_act + textAngle - E_pas - beta, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61186))
        ' Kp is the ratio of the GetDouble(9) resource plus, then minus, sin(phi) times the sine
        ' of a scaled E term shifted by phi, times an exponential of the scaled exponent sum and
        ' tan(phi); a zero denominator gives infinity, not an error.
        Kp = (BinaryResources.GetDouble(9) + Math.Sin(phi) * Math.Sin(BinaryResources.GetDouble(Eleven) * E_pas + phi)) / (BinaryResources.GetDouble(9) - Math.Sin(phi) * Math.Sin(BinaryResources.GetDouble(Eleven) * E_act + phi)) * Math.Exp(BinaryResources.GetDouble(Eleven) * (E_act + textAngle - E_pas - beta) * Math.Tan(phi))
        ' Only five slots are filled; String.Concat treats the Nothing entries as empty, and
        ' output follows slot index order, not the order of the assignments below.
        Dim numeratorParts(BinaryResources.GetInt(Sixteen) - 1) As String
        numeratorParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61679)
        numeratorParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTwo
        numeratorParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59740)
        numeratorParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextTwo
        numeratorParts(BinaryResources.GetInt(Fifteen)) = TextDecoder.Decode("", 61218)
        Dim denominatorParts(BinaryResources.GetInt(Sixteen) - 1) As String
        denominatorParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57603)
        denominatorParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTwo
        denominatorParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58034)
        denominatorParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextTwo
        denominatorParts(BinaryResources.GetInt(Fifteen)) = TextDecoder.Decode("", 61218)
        ' This step prints Kp before the optional cosine correction, so when that correction
        ' applies the value printed here differs from the one returned.
        steps.Add_ParenthesesTwoParameterFractionMergeOneParameterPower(TextDecoder.Decode("", 61470), TextDecoder.Decode("", 57475),
         String.Concat(numeratorParts), "", "",
         String.Concat(denominatorParts), "", "", "", TextDecoder.Decode("", 57892), "",
         TextDecoder.Decode("", 63517) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61218),
         CStr(Math.Round(Kp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58971))
        ' Kp is divided by cos(fi_d) here; as fi_d nears a right angle the cosine tends to zero
        ' and the coefficient grows without bound. For fi_d of 20° the cosine is 0.9397.
        If Not skipCosineFactor Then
            Kp *= BinaryResources.GetDouble(9) / Math.Cos(fi_d)
            steps.Add_FractionSimple(TextDecoder.Decode("", 63229), TextDecoder.Decode("", 60220), "", TextDecoder.Decode("", 63229), TextDecoder.Decode("", 60794), "", "",
             TextDecoder.Decode("", 58578) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 61218), "", "",
             "", CStr(Math.Round(Kp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57420))
        End If
        Return Kp
    End Function

    ''' <summary>
    ''' ConstVol, A and B stay Nothing unless their condition holds, and Concat renders Nothing as
    ''' empty, so an optional piece simply vanishes from the text. Any exception is discarded; the
    ''' return is then Nothing, or the concatenated text if the failure came after it was assigned.
    ''' </summary>
    Public Function GetKpString(ByRef soil As String, ByRef ka_p As Double, ByRef ka_cv As Double, ByRef FiP As Double, ByRef FiPr As Double, ByRef FiCV As Double, ByRef SoilConstantVolume As Boolean) As String
        Dim A, B, ConstVol As String
        Try
            If SoilConstantVolume = True Then
                ConstVol = TextDecoder.Decode("", 60912)
            End If
            If FiPr <> BinaryResources.GetDouble(8) Then A = TextDecoder.Decode("", 58244) & CStr(Math.Round(FiPr, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61488)
            If FiCV <> BinaryResources.GetDouble(8) Then B = TextDecoder.Decode("", 58526) & CStr(Math.Round(FiCV, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61488)

            Dim parts(BinaryResources.GetInt(ActiveCoefficientRowIndex) - 1) As String
            parts(BinaryResources.GetInt(1)) = soil
            parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59345)
            parts(BinaryResources.GetInt(3)) = ConstVol
            parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61152)
            parts(BinaryResources.GetInt(Fifteen)) = CStr(Math.Round(ka_p, BinaryResources.GetInt(2)))
            parts(BinaryResources.GetInt(Sixteen)) = TextDecoder.Decode("", 62128)
            parts(BinaryResources.GetInt(Seventeen)) = CStr(Math.Round(ka_cv, BinaryResources.GetInt(2)))
            parts(BinaryResources.GetInt(Eighteen)) = TextDecoder.Decode("", 62604)
            parts(BinaryResources.GetInt(DefaultUnitWeight)) = CStr(Math.Round(FiP, BinaryResources.GetInt(2)))
            parts(BinaryResources.GetInt(ElementCount20)) = A
            parts(BinaryResources.GetInt(ActiveEarthPressureRowIndex)) = B
            parts(BinaryResources.GetInt(ElementCount22)) = TextDecoder.Decode("", 63618)
            ' Output follows slot index order, so moving a piece in the text means changing its
            ' slot key, not reordering these assignments.
            GetKpString = String.Concat(parts)

            ' Both sides are rounded to the same decimals and FiP enters by magnitude; values that
            ' round equal add nothing even when FiP is slightly larger.
            If Math.Round(Math.Abs(FiP), BinaryResources.GetInt(2)) > Math.Round(ka_p, BinaryResources.GetInt(2)) Then
                GetKpString = GetKpString & TextDecoder.Decode("", 57707)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Mirrors GetKpString slot for slot with different decoded fragments and the same rules for
    ''' absent pieces, swallowed exceptions and the magnitude check, so a layout change in one
    ''' belongs in both.
    ''' </summary>
    Public Function GetKaString(ByRef soil As String, ByRef ka_p As Double, ByRef ka_cv As Double, ByRef FiP As Double, ByRef FiPr As Double, ByRef FiCV As Double, ByRef SoilConstantVolume As Boolean) As String
        Dim A, B, ConstVol As String
        Try
            If SoilConstantVolume = True Then
                ConstVol = TextDecoder.Decode("", 57712)
            End If
            If FiPr <> BinaryResources.GetDouble(8) Then A = TextDecoder.Decode("", 62853) & CStr(Math.Round(FiPr, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62621)
            If FiCV <> BinaryResources.GetDouble(8) Then B = TextDecoder.Decode("", 63676) & CStr(Math.Round(FiCV, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62621)

            Dim parts(BinaryResources.GetInt(ActiveCoefficientRowIndex) - 1) As String
            parts(BinaryResources.GetInt(1)) = soil
            parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59975)
            parts(BinaryResources.GetInt(3)) = ConstVol
            parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61286)
            parts(BinaryResources.GetInt(Fifteen)) = CStr(Math.Round(ka_p, BinaryResources.GetInt(2)))
            parts(BinaryResources.GetInt(Sixteen)) = TextDecoder.Decode("", 60887)
            parts(BinaryResources.GetInt(Seventeen)) = CStr(Math.Round(ka_cv, BinaryResources.GetInt(2)))
            parts(BinaryResources.GetInt(Eighteen)) = TextDecoder.Decode("", 59706)
            parts(BinaryResources.GetInt(DefaultUnitWeight)) = CStr(Math.Round(FiP, BinaryResources.GetInt(2)))
            parts(BinaryResources.GetInt(ElementCount20)) = A
            parts(BinaryResources.GetInt(ActiveEarthPressureRowIndex)) = B
            parts(BinaryResources.GetInt(ElementCount22)) = TextDecoder.Decode("", 60407)
            GetKaString = String.Concat(parts)

            If Math.Round(Math.Abs(FiP), BinaryResources.GetInt(2)) > Math.Round(ka_p, BinaryResources.GetInt(2)) Then
                GetKaString = GetKaString & TextDecoder.Decode("", 62786)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Visits Geometry by index between resource-derived bounds and hands each visited layer to the
    ''' single-layer overload; an exception ends the walk silently, leaving earlier layers updated.
    ''' </summary>
    Public Sub ResetSoilsToRankine(ByRef Geometry As List(Of SoilLayer2))
        Try
            Dim i As Integer
            For i = BinaryResources.GetInt(1) To Geometry.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ResetSoilsToRankine(Geometry(i))
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When SoilType differs from the GetInt(0) resource, one FrictionAngle drives both peak and
    ''' constant-volume coefficients, so the Cv field is a copy; otherwise FRpeak and
    ''' ConstantVolumeFrictionAngle give separate values.
    ''' </summary>
    Public Sub ResetSoilsToRankine(ByRef SoilObjectToAnalyze As SoilLayer2)
        Try
            If SoilObjectToAnalyze.SoilType <> BinaryResources.GetInt(0) Then
                SoilObjectToAnalyze.RankineActiveCoefficient = Rankine_Ka(SoilObjectToAnalyze.FrictionAngle, CBool(BinaryResources.GetInt(1)))
                SoilObjectToAnalyze.ActiveCoefficientCv = SoilObjectToAnalyze.RankineActiveCoefficient
            Else
                SoilObjectToAnalyze.RankineActiveCoefficient = Rankine_Ka(SoilObjectToAnalyze.FRpeak, CBool(BinaryResources.GetInt(1)))
                SoilObjectToAnalyze.ActiveCoefficientCv = Rankine_Ka(SoilObjectToAnalyze.ConstantVolumeFrictionAngle, CBool(BinaryResources.GetInt(1)))
            End If
            ' Repeats the active block's SoilType test and angle choice, so both blocks must
            ' change together to keep active and passive coefficients on the same angles.
            If SoilObjectToAnalyze.SoilType <> BinaryResources.GetInt(0) Then
                SoilObjectToAnalyze.RankinePassiveCoefficient = Rankine_Kp(SoilObjectToAnalyze.FrictionAngle, CBool(BinaryResources.GetInt(1)))
                SoilObjectToAnalyze.PassiveCoefficientCv = SoilObjectToAnalyze.RankinePassiveCoefficient
            Else
                SoilObjectToAnalyze.RankinePassiveCoefficient = Rankine_Kp(SoilObjectToAnalyze.FRpeak, CBool(BinaryResources.GetInt(1)))
                SoilObjectToAnalyze.PassiveCoefficientCv = Rankine_Kp(SoilObjectToAnalyze.ConstantVolumeFrictionAngle, CBool(BinaryResources.GetInt(1)))
            End If

        Catch ex As Exception
        End Try
    End Sub
End Module
