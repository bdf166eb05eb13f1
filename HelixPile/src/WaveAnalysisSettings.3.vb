Imports System.Math

Partial Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings


        ''' <summary>
        ''' Maps a method number to its display name. Zero returns a decoded stored string, ModeOne
        ''' to ModeFive and 6 to 7 return literals, and any other value returns an empty string.
        ''' </summary>
        Public Shared Function OverTopMethodString(ByRef vm_message As Integer) As String
            Select Case vm_message
                Case 0
                    Return TextDecoder.Decode("", 59412)
                Case ModeOne
                    Return "Mass and Van der Meer (1999)"
                Case ModeTwo
                    Return "E.U. Pullen et al. (2007)"
                Case ModeThree
                    Return "EurOtop (2016)"
                Case ModeFour
                    Return "CEM (2003)"
                Case ModeFive
                    Return "Stating (1978)"
                Case 6
                    Return "Bestack (1934)"
                Case 7
                    Return "Saville (1956)"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Short labels keyed exactly like OverTopMethodString. A new method needs a Case in both
        ''' functions so the long and short names stay aligned.
        ''' </summary>
        Public Shared Function OverTopMethodShortString(ByRef vm_message As Integer) As String
            Select Case vm_message
                Case 0
                    Return TextDecoder.Decode("", 63264)
                Case ModeOne
                    Return "Vm-vdm (1999)"
                Case ModeTwo
                    Return "Vm-p (2007)"
                Case ModeThree
                    Return "EurOtop (2016)"
                Case ModeFour
                    Return "CEM (2003)"
                Case ModeFive
                    Return "ST (1978)"
                Case 6
                    Return "Bes (1934)"
                Case 7
                    Return "Sav (1956)"
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Each loop value becomes one item, in loop order, and keys with no Case add an empty
        ''' item. Code that maps SelectedIndex back to a method number must use the same start and
        ''' step as this loop.
        ''' </summary>
        Public Shared Sub PopulateOverTopComboBox(ByRef a As ComboBox)
            a.Items.Clear()
            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(18) Step BinaryResources.GetInt(0)
                Dim m As String = OverTopMethodString(i)
                a.Items.Add(m)
            Next
        End Sub

        ''' <summary>
        ''' Eq. 6.49 Met and Van der Meer (1999)
        ''' </summary>
        ''' <param name="HS_LTP">Length-term extrapolation of significant wave height</param>
        Function q_EQ_6_49(ByRef HS_LTP As Double, ByRef hb_lt As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef nv As FormulaFormatting.FractionBuilder) As Double
            ' The exponent is (factor · hb_lt / HS_LTP) raised to a resource power, so a zero
            ' HS_LTP gives a non-finite result. The decay is then scaled by SQRTgHmo3 and a
            ' resource factor.
            Dim q_lt As Double = BinaryResources.GetDouble(2987) * Exp(-(BinaryResources.GetDouble(19) * hb_lt / HS_LTP) ^ BinaryResources.GetDouble(4))
            q_lt *= SQRTgHmo3(HS_LTP, unit) * BinaryResources.GetDouble(86)
            If nv IsNot Nothing Then
                With nv
                    ' The formula text in the report is a fixed literal. Changing a resource value
                    ' changes q_lt but not this printed text.
                    .Add_SimpleEqual("q_LTP", "=", "=" & Math.Round(q_lt, BinaryResources.GetInt(3)), "3.4 * Exp(-(4.7 * hb_lt / HS_LTP) ^ 4) *  SQRT(g*HS_LTP^3)")
                End With
            End If
            Return q_lt
        End Function

        ''' <summary>
        ''' HS_LTP is copied into h before any scaling, so the caller's ByRef value is never
        ''' changed.
        ''' </summary>
        Public Function SQRTgHmo3(ByRef HS_LTP As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2) As Double
            Dim h As Double = HS_LTP
            ' Only when UnitSystem equals resource int 0 is the height scaled before the power. As
            ' a result, the same HS_LTP gives different results in the two unit systems.
            If unit.UnitSystem = BinaryResources.GetInt(0) Then
                h *= BinaryResources.GetDouble(448)
            End If
            Return Sqrt(BinaryResources.GetDouble(1642) * h ^ BinaryResources.GetDouble(43))
        End Function

        ''' <summary>
        ''' Eq. 6.50 engineering estimate Van der Meer (2010)
        ''' </summary>
        ''' <param name="HS_LTP">Length-term extrapolation of significant wave height</param>
        Function q_EQ_6_50(ByRef HS_LTP As Double, ByRef hb_lt As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef nv As FormulaFormatting.FractionBuilder) As Double
            ' This has the same structure as q_EQ_6_49, except the exponent is the plain scaled
            ' ratio with no power applied.
            Dim q_lt As Double = BinaryResources.GetDouble(2988) * Exp(-(BinaryResources.GetDouble(2989) * hb_lt / HS_LTP))
            q_lt *= SQRTgHmo3(HS_LTP, unit) * BinaryResources.GetDouble(86)
            If nv IsNot Nothing Then
                With nv
                    .Add_SimpleEqual("q_LTP", "=", "=" & Math.Round(q_lt, BinaryResources.GetInt(3)), "0.54 * Exp(-(3.8 * hb_lt / HS_LTP))*sqrt(g*HS_LTP^3)")
                End With
            End If
            Return q_lt
        End Function

        Function q_EQ_6_51(ByRef HS_LTP As Double, ByRef TP_LTP As Double, ByRef hm As Double, ByRef d_toe As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef nv As FormulaFormatting.FractionBuilder) As Double
            ' Despite its name, hb_ratio is TP_LTP / HS_LTP. Max raises it to the lower bound
            ' first, then Min caps it at the upper bound, so Min wins if the bounds ever cross.
            Dim hb_ratio As Double = TP_LTP / HS_LTP
            hb_ratio = Max(BinaryResources.GetDouble(2990), hb_ratio)
            hb_ratio = Min(BinaryResources.GetDouble(2991), hb_ratio)
            ' Both hm and d_toe appear in a denominator, so either being zero gives a non-finite
            ' q_lt.
            Dim q_lt As Double = BinaryResources.GetDouble(2992) * (HS_LTP / (hm * d_toe)) ^ BinaryResources.GetDouble(17) * Exp(-(BinaryResources.GetDouble(843) * hb_ratio))
            q_lt *= SQRTgHmo3(HS_LTP, unit) * BinaryResources.GetDouble(86)

            If nv IsNot Nothing Then
                With nv
                    .Add_FractionSimple("q_LTP", "=", "212", "2.7 * HS_LTP", "hm * d_toe", "2.7 * ", CStr(Math.Round(hb_ratio, BinaryResources.GetInt(2))), "=")
                    .Add_SimpleEqual("q_LTP", "=", "=" & Math.Round(q_lt, BinaryResources.GetInt(3)), "212 * (HS_LTP / (hm * d_toe)) * exp (-(1.3 * hb_lt / HS_LTP)")
                End With
            End If
            Return q_lt
        End Function

        Function q_EQ_6_52(ByRef HS_LTP As Double, ByRef TP_LTP As Double, ByRef hm As Double, ByRef d_toe As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef nv As FormulaFormatting.FractionBuilder) As Double
            Dim hb_ratio As Double = TP_LTP / HS_LTP
            ' Only a lower bound is applied here. The ratio is then raised to a power rather than
            ' used in an exponential.
            hb_ratio = Max(BinaryResources.GetDouble(897), hb_ratio)
            Dim q_lt As Double = BinaryResources.GetDouble(456) * (HS_LTP / (hm * d_toe)) ^ BinaryResources.GetDouble(17) * hb_ratio ^ BinaryResources.GetDouble(399)
            q_lt *= SQRTgHmo3(HS_LTP, unit) * BinaryResources.GetDouble(86)
            If nv IsNot Nothing Then
                With nv
                    .Add_FractionSimple("q_LTP", "=", "28.5", "2.7 * HS_LTP", "hm * d_toe", "2.7 * ", CStr(Math.Round(hb_ratio, BinaryResources.GetInt(2))), "=")
                    .Add_SimpleEqual("q_LTP", "=", "=" & Math.Round(q_lt, BinaryResources.GetInt(3)), "28.5 * (HS_LTP / (hm * d_toe)) ^ 1.5 * hb_lt ^ 1.9")
                End With
            End If
            Return q_lt

        End Function

        Function q_EQ_6_53(ByRef HS_LTP As Double, ByRef TP_LTP As Double, ByRef B As Double, ByRef hm As Double, ByRef d_toe As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef nv As FormulaFormatting.FractionBuilder) As Double
            Dim hb_ratio As Double = TP_LTP / HS_LTP
            ' Only an upper bound is applied here, through Min. Small ratios pass through
            ' unchanged.
            hb_ratio = Min(BinaryResources.GetDouble(2993), hb_ratio)
            ' Two power terms are multiplied together, (hm / d_toe) and (HS_LTP / (d_toe · B)).
            ' d_toe and B must both be nonzero.
            Dim q_lt As Double = BinaryResources.GetDouble(4) * (hm / d_toe) ^ BinaryResources.GetDouble(17) * BinaryResources.GetDouble(2994) * (HS_LTP / (d_toe * B)) ^ BinaryResources.GetDouble(17) * Exp(-(BinaryResources.GetDouble(843) * hb_ratio))

            q_lt *= SQRTgHmo3(HS_LTP, unit) * BinaryResources.GetDouble(86)
            If nv IsNot Nothing Then
                With nv
                    .Add_FractionSimple("q_LTP", "=", "0.14 * (B / hm)^1.5 * (HS_LTP / (hm * d_toe))",
                                        "2.7 * HS_LTP", "hm * d_toe", "2.7 * ", CStr(Math.Round(hb_ratio, BinaryResources.GetInt(2))), "=")
                    .Add_SimpleEqual("q_LTP", "=", "=" & Math.Round(q_lt, BinaryResources.GetInt(3)), "0.14 * (B / hm)^1.5 * (HS_LTP / (hm * d_toe)) * exp(-(1.3 * hb_lt / HS_LTP))")
                End With
            End If
            Return q_lt
        End Function

        Function q_EQ_6_54(ByRef HS_LTP As Double, ByRef TP_LTP As Double, ByRef B As Double, ByRef hm As Double, ByRef d_toe As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef nv As FormulaFormatting.FractionBuilder) As Double
            Dim hb_ratio As Double = TP_LTP / HS_LTP
            ' The ratio is floored with the same resource as q_EQ_6_52, and it enters q_lt as a
            ' power.
            hb_ratio = Max(BinaryResources.GetDouble(897), hb_ratio)
            Dim q_lt As Double = BinaryResources.GetDouble(4) * (hm / d_toe) ^ BinaryResources.GetDouble(17) * BinaryResources.GetDouble(1848) * (HS_LTP / (d_toe * B)) ^ BinaryResources.GetDouble(17) * hb_ratio ^ BinaryResources.GetDouble(399)
            q_lt *= SQRTgHmo3(HS_LTP, unit) * BinaryResources.GetDouble(86)

            If nv IsNot Nothing Then
                With nv
                    .Add_FractionSimple("q_LTP", "=", "2.6 * (B / hm)^1.5 * (HS_LTP / (hm * d_toe))", "2.7 * HS_LTP", "hm * d_toe",
                                        "2.7 * ", CStr(Math.Round(hb_ratio, BinaryResources.GetInt(2))), "=")
                    .Add_SimpleEqual("q_LTP", "=", "=" & Math.Round(q_lt, BinaryResources.GetInt(3)), "2.6 * (B / hm)^1.5 * (HS_LTP / (hm * d_toe)) * hb_lt ^ 2.6")
                End With
            End If
            Return q_lt
        End Function
        ''' <summary>
        ''' Fig.3.1 ASCE7-22
        ''' </summary>
        Public Function ReturnCP_ASCE7() As Double
            ' Risk categories 0 to 3 return resource values, category 4 returns the class field
            ' Cp, and any other value returns 0. In the ASCE 7-16 pressure branch, a 0 reduces
            ' p1_max to 1.2 · d · p; for example, d = 3 and p = 10 give 36.
            Select Case ASCE7_RISK_CATEGORY
                Case 0
                    Return BinaryResources.GetDouble(230)
                Case 1
                    Return BinaryResources.GetDouble(100)
                Case 2
                    Return BinaryResources.GetDouble(121)
                Case 3
                    Return BinaryResources.GetDouble(315)
                Case 4
                    Return Cp
                Case Else
                    Return 0
            End Select

        End Function
        ''' <summary>
        ''' the design-level wave-run-up height (DWRH) 
        ''' </summary>
        Function Hdesign_ASCE7_22(ByRef Rup2_estimation_10_2 As Double, ByRef coastal_structure_ As Integer, ByRef levelOfwater As Integer, INCLUDE_SL_rise As Boolean) As Double
            ' When coastal_structure_ is 0, only the scaled run-up is returned. Hs and the
            ' sea-level factor are not used.
            If coastal_structure_ = 0 Then
                Return BinaryResources.GetDouble(2982) * Rup2_estimation_10_2
            End If
            Dim Hdesign_wave_event = BinaryResources.GetDouble(230) * Hs
            Dim Maxx_nhg As Double = BinaryResources.GetDouble(2982) * Rup2_estimation_10_2
            ' Sl_rise keeps its default resource value for levelOfwater 0 and for any value
            ' outside 1 to 3. Only 1, 2 and 3 replace it.
            If INCLUDE_SL_rise Then
                Dim Sl_rise As Double = BinaryResources.GetDouble(9)
                Select Case levelOfwater
                    Case 0

                    Case 1
                        Sl_rise = BinaryResources.GetDouble(4)

                    Case 2
                        Sl_rise = BinaryResources.GetDouble(897)
                    Case 3
                        Sl_rise = BinaryResources.GetDouble(52)
                End Select
                Hdesign_wave_event *= Sl_rise
            End If

            ' The scaled run-up caps the result. For example, an event height of 5 against a cap
            ' of 4 returns 4, so the sea-level factor cannot push the result above the cap.
            Hdesign_wave_event = Min(Hdesign_wave_event, Maxx_nhg)
            Return Hdesign_wave_event


        End Function
    End Class

End Module
