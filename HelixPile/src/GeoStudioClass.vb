' Builds a trapezoidal lateral pressure profile over a range of soil levels and writes it into two
' parallel load arrays, and adds two small flow helpers. The trapezoid routine reads level
' elevations from pEQ.yp and the stage flags in pSoil, then picks one of four cases: default or
' custom top percentage, each with or without EQ_Hexc. It returns Lh to the caller, appends
' summary text to Wall_actType and, when withReport is set, adds formula lines to the supplied
' FractionBuilder. Scaling factors and rounding digits all come from BinaryResources by index, so
' results change with those indexed values rather than with code. The two helpers depend only on
' their arguments and BinaryResources constants.
Partial Friend Module SeismicCalculations

Partial Public Class EquilibriumSolver

#Region "EQ and CS procedures"

    ''' <summary>
    ''' Fills q_dh_Pa and q_al_Pa for indices i through ni with a pressure that varies linearly with
    ''' elevation, and sets Lh to the height the trapezoid spans. Both arrays are also written at
    ''' the last index of pEQ.yp, so they must be at least that large and at least ni. The formulas
    ''' treat yp(i) - yp(k) as the distance below level i, which is positive only when yp falls as
    ''' the index rises. Because every parameter is ByRef, Lh, Wall_actType and both arrays are
    ''' outputs the caller sees.
    ''' </summary>
    Public Shared Sub EQ_DistributeTrapezoidRTline(ByRef pSoil As StageListHelpers.StageSettings, ByRef pEQ As SectionGeometry.RtLine, ByRef i As Integer, ByRef Lh As Double, ByRef Ph_act As Double,
                                   ByRef ni As Integer, ByRef j_last As Integer, ByRef Wall_actType As String, ByRef WallOrReinforce As String, ByRef q_dh_Pa() As Double, ByRef q_al_Pa() As Double, ByRef General_U As ProjectInfoHelper.ProjectInfo2, ByRef withReport As Boolean, ByRef rpt_Rankine_Distributed_Force As FormulaFormatting.FractionBuilder)

        Dim j, N_soil_tot As Integer
        Dim TrapTopPercent As Double
        Dim SigmaH, Sigma As Double
        ' N_soil_tot is the last index of yp in the dimension named by the resource value. The
        ' non-Hexc cases use it as the bottom of the trapezoid, even though their loops stop at
        ' ni.
        N_soil_tot = pEQ.yp.GetUpperBound(BinaryResources.GetInt(1))
        ' In the default shape the top ordinate and the slope are fixed multiples of Ph_act/Lh.
        ' The custom branch further down instead splits the load using EQ_TrapTopPercent.
        If Not pSoil.EQ_UseCustomTrapezoid Then
            ' Without EQ_Hexc the trapezoid spans from level i down to the last level of yp; with
            ' it, the span ends at level ni.
            If (Not pSoil.EQ_Hexc) Then
                j = i
                ' Example: yp(i) = 10 and yp(N_soil_tot) = 2 give Lh = 8. An Lh of zero makes the
                ' divisions below yield Infinity or NaN, because Double division does not throw.
                Lh = pEQ.yp(j) - pEQ.yp(N_soil_tot)
                SigmaH = BinaryResources.GetDouble(11) * Ph_act / Lh
                ' Sigma is a slope per unit depth, so Sigma * Lh equals the resource factor times
                ' SigmaH. The profile's total change over the full height is therefore the same
                ' whatever Lh is.
                Sigma = BinaryResources.GetDouble(111) * SigmaH / Lh

                ' This method only appends to Wall_actType and never resets it. Values are rounded
                ' to the digit count held at resource index 2.
                Wall_actType = Wall_actType & WallOrReinforce & "Hexc = " & Math.Round(Ph_act, BinaryResources.GetInt(2)) &
                               vbTab & "Htrapz = " & Math.Round(Lh, BinaryResources.GetInt(2)) &
                               vbTab & "σ = " & Math.Round(BinaryResources.GetDouble(155) * SigmaH, BinaryResources.GetInt(2)) &
                               General_U.Grade & vbTab & "@ Top of wall"

                ' The second summary piece reports the slope term Sigma, scaled by the same
                ' factor, in place of SigmaH.
                Wall_actType = Wall_actType & WallOrReinforce & "Hexc = " & Math.Round(Ph_act, BinaryResources.GetInt(2)) &
                               vbTab & "Htrapz = " & Math.Round(Lh, BinaryResources.GetInt(2)) &
                               vbTab & "σ = " & Math.Round(BinaryResources.GetDouble(155) * Sigma, BinaryResources.GetInt(2)) &
                               General_U.Grade & vbTab & "@ Top of wall"

                ' Report lines are written only when withReport is set; the numeric results are
                ' computed the same way either way.
                If withReport Then

                    rpt_Rankine_Distributed_Force.Add_SimpleText(vbNewLine)

                    rpt_Rankine_Distributed_Force.Add_TwoParameterFraction(GeometryHelpers.ConfigTextEleven & " = ",
                                                                       TextDecoder.Decode("", 61576),
                                                                       TextDecoder.Decode("", 63133), TextDecoder.Decode("", 62234),
                                                                       TextDecoder.Decode("", 62515),
                                                                       "=" & vbTab,
                                                                       Math.Round(BinaryResources.GetDouble(155) * SigmaH, BinaryResources.GetInt(2)),
                                                                       General_U.Grade & ", where:")

                    ' The second report value is recomputed from Ph_act and Lh with its own
                    ' resource factor, rather than being taken from SigmaH or Sigma.
                    rpt_Rankine_Distributed_Force.Add_TwoParameterFraction(GeometryHelpers.ConfigTextEleven & " = ",
                                                                       TextDecoder.Decode("", 61848),
                                                                       TextDecoder.Decode("", 58922), TextDecoder.Decode("", 62234),
                                                                       TextDecoder.Decode("", 62515),
                                                                       "=" & vbTab,
                                                                       Math.Round(BinaryResources.GetDouble(22) * Ph_act / Lh, BinaryResources.GetInt(2)),
                                                                       General_U.Grade & TextDecoder.Decode("", 62556))

                End If


                ' The loop covers only i through ni even though Lh was measured down to
                ' N_soil_tot. Levels between ni and N_soil_tot keep whatever the caller stored,
                ' except the single bottom entry set below.
                For k As Integer = i To ni

                    ' At k = i the depth term is zero, so the value is the scaled SigmaH, and each
                    ' unit of depth lowers it by Sigma. Both arrays get identical values here and
                    ' differ only through the endpoint overrides after the loop.
                    q_dh_Pa(k) = BinaryResources.GetDouble(155) * SigmaH - Sigma * (pEQ.yp(i) - pEQ.yp(k))
                    q_al_Pa(k) = BinaryResources.GetDouble(155) * SigmaH - Sigma * (pEQ.yp(i) - pEQ.yp(k))

                Next
                ' These overrides must follow the loop, or the loop would overwrite them. q_dh_Pa
                ' loses its top ordinate and q_al_Pa its bottom one.
                q_dh_Pa(i) = BinaryResources.GetDouble(8)
                q_al_Pa(N_soil_tot) = BinaryResources.GetDouble(8)

            Else

                j = i
                ' Example: yp(i) = 10 and yp(ni) = 4 give Lh = 6, so the trapezoid ends at ni
                ' instead of at the last level.
                Lh = pEQ.yp(j) - pEQ.yp(ni)
                SigmaH = BinaryResources.GetDouble(11) * Ph_act / Lh
                Sigma = BinaryResources.GetDouble(111) * SigmaH / Lh

                Wall_actType = Wall_actType & WallOrReinforce & "Hexc = " & Math.Round(Ph_act, BinaryResources.GetInt(2)) &
                               vbTab & "Htrapz = " & Math.Round(Lh, BinaryResources.GetInt(2)) &
                               vbTab & "σ = " & Math.Round(BinaryResources.GetDouble(155) * SigmaH, BinaryResources.GetInt(2)) &
                               General_U.Grade & vbTab & "@ Top of wall"

                Wall_actType = Wall_actType & WallOrReinforce & "Hexc = " & Math.Round(Ph_act, BinaryResources.GetInt(2)) &
                               vbTab & "Htrapz = " & Math.Round(Lh, BinaryResources.GetInt(2)) &
                               vbTab & "σ = " & Math.Round(BinaryResources.GetDouble(22) * Ph_act / Lh, BinaryResources.GetInt(2)) &
                               General_U.Grade & vbTab & "@ Top of wall"

                ' Only the Hexc cases close the summary with a line break here; the non-Hexc
                ' default case does not.
                Wall_actType = Wall_actType & WallOrReinforce & vbNewLine

                If withReport Then

                    rpt_Rankine_Distributed_Force.Add_SimpleText(vbNewLine)

                    rpt_Rankine_Distributed_Force.Add_TwoParameterFraction(GeometryHelpers.ConfigTextEleven & " = ",
                                                                       TextDecoder.Decode("", 61576),
                                                                       TextDecoder.Decode("", 63133), TextDecoder.Decode("", 62234),
                                                                       TextDecoder.Decode("", 62515),
                                                                       "=" & vbTab,
                                                                       Math.Round(BinaryResources.GetDouble(155) * SigmaH, BinaryResources.GetInt(2)),
                                                                       General_U.Grade & ", where:")

                    rpt_Rankine_Distributed_Force.Add_TwoParameterFraction(GeometryHelpers.ConfigTextEleven & " = ",
                                                                       TextDecoder.Decode("", 61848),
                                                                       TextDecoder.Decode("", 58922), TextDecoder.Decode("", 62234),
                                                                       TextDecoder.Decode("", 62515),
                                                                       "=" & vbTab,
                                                                       Math.Round(BinaryResources.GetDouble(22) * Ph_act / Lh, BinaryResources.GetInt(2)),
                                                                       General_U.Grade & TextDecoder.Decode("", 62556))

                End If

                ' Since j equals i, this loop matches the non-Hexc loop, except that its span ends
                ' at ni.
                For k As Integer = j To ni
                    q_dh_Pa(k) = BinaryResources.GetDouble(155) * SigmaH - Sigma * (pEQ.yp(j) - pEQ.yp(k))
                    q_al_Pa(k) = BinaryResources.GetDouble(155) * SigmaH - Sigma * (pEQ.yp(j) - pEQ.yp(k))
                Next

                q_dh_Pa(j) = BinaryResources.GetDouble(8)

                ' When j_last is a smaller index than ni, levels from j_last onward are cleared so
                ' the load stops at j_last, and the last level of yp is cleared in both arrays. If
                ' j_last is ni or more, nothing further changes.
                If (j_last < ni) Then
                    q_al_Pa(j_last) = BinaryResources.GetDouble(8)

                    ' The starting offset from j_last comes from resource index 0; q_al_Pa(j_last)
                    ' itself was already set on the line above.
                    For k As Integer = j_last + BinaryResources.GetInt(0) To ni
                        q_dh_Pa(k) = BinaryResources.GetDouble(8)
                        q_al_Pa(k) = BinaryResources.GetDouble(8)
                    Next

                    q_dh_Pa(N_soil_tot) = BinaryResources.GetDouble(8)
                    q_al_Pa(N_soil_tot) = BinaryResources.GetDouble(8)
                End If

            End If

        Else
            ' In the custom shape, the summary records EQ_TrapTopPercent, rounded to the digit
            ' count at resource index 3, before any value is computed.
            Wall_actType = Wall_actType & WallOrReinforce & "Trapezoid Top Percent = " & Math.Round(pSoil.EQ_TrapTopPercent, BinaryResources.GetInt(3)) & vbNewLine
            TrapTopPercent = pSoil.EQ_TrapTopPercent

            If Not pSoil.EQ_Hexc Then
                j = i
                Lh = pEQ.yp(i) - pEQ.yp(N_soil_tot)

                ' SigmaH carries the TrapTopPercent share of the resultant, taken as a fraction of
                ' the resource value at index 88. Sigma starts at the index-8 value and changes
                ' only when the percentage is below the index-88 value.
                SigmaH = (BinaryResources.GetDouble(11) * Ph_act * (TrapTopPercent / BinaryResources.GetDouble(88))) / Lh
                Sigma = BinaryResources.GetDouble(8)

                If TrapTopPercent < BinaryResources.GetDouble(88) Then
                    ' Sigma takes what remains of the full uniform ordinate after SigmaH. Math.Max
                    ' clamps it so it is never below the index-8 value.
                    Sigma = Math.Max(Ph_act * BinaryResources.GetDouble(11) / Lh - SigmaH, BinaryResources.GetDouble(8))
                End If

                If withReport Then

                    rpt_Rankine_Distributed_Force.Add_SimpleText(vbNewLine)

                    rpt_Rankine_Distributed_Force.Add_TwoParameterFraction(GeometryHelpers.ConfigTextEleven & " = ",
                                                                       TextDecoder.Decode("", 61576),
                                                                       TextDecoder.Decode("", 61858) & Math.Round(TrapTopPercent, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58737),
                                                                       TextDecoder.Decode("", 62234),
                                                                       TextDecoder.Decode("", 60975),
                                                                       "=" & vbTab,
                                                                       Math.Round(SigmaH, BinaryResources.GetInt(2)),
                                                                       General_U.Grade & ", where:")

                    rpt_Rankine_Distributed_Force.Add_OneParameterMergeTwoParameterFraction(" = ",
                                                                       TextDecoder.Decode("", 61848),
                                                                       TextDecoder.Decode("", 57455),
                                                                       TextDecoder.Decode("", 61576),
                                                                       TextDecoder.Decode("", 62701),
                                                                       TextDecoder.Decode("", 59636),
                                                                       TextDecoder.Decode("", 62234),
                                                                       TextDecoder.Decode("", 62515),
                                                                       "=" & vbTab,
                                                                       Math.Round(Sigma, BinaryResources.GetInt(2)),
                                                                       General_U.Grade)

                End If

                ' This interpolates linearly from SigmaH at level i to Sigma at depth Lh. Example:
                ' yp(i) = 10, yp(k) = 7 and Lh = 6 give a depth ratio of 0.5, so q is the midpoint
                ' of SigmaH and Sigma. The ratio reaches 1 only at N_soil_tot, which this loop
                ' does not fill.
                For k As Integer = i To ni
                    q_dh_Pa(k) = SigmaH - (SigmaH - Sigma) * (pEQ.yp(i) - pEQ.yp(k)) / Lh
                    q_al_Pa(k) = SigmaH - (SigmaH - Sigma) * (pEQ.yp(i) - pEQ.yp(k)) / Lh
                Next

                ' These are the same endpoint overrides as in the default non-Hexc case, placed
                ' after the loop for the same reason.
                q_dh_Pa(i) = BinaryResources.GetDouble(8)
                q_al_Pa(N_soil_tot) = BinaryResources.GetDouble(8)

            Else

                j = i
                ' Here Lh ends at ni, so the interpolation ratio reaches exactly 1 at k = ni and q
                ' there equals Sigma.
                Lh = pEQ.yp(j) - pEQ.yp(ni)
                SigmaH = (BinaryResources.GetDouble(11) * Ph_act * (TrapTopPercent / BinaryResources.GetDouble(88))) / Lh
                Sigma = BinaryResources.GetDouble(8)

                If (TrapTopPercent < BinaryResources.GetDouble(88)) Then

                    Sigma = Math.Max(Ph_act * BinaryResources.GetDouble(11) / Lh - SigmaH, BinaryResources.GetDouble(8))

                End If

                ' In this Hexc custom case the summary gets only a line break, because the top
                ' percentage was already recorded above.
                Wall_actType = Wall_actType & WallOrReinforce & vbNewLine


                If withReport Then

                    rpt_Rankine_Distributed_Force.Add_SimpleText(vbNewLine)

                    rpt_Rankine_Distributed_Force.Add_TwoParameterFraction(GeometryHelpers.ConfigTextEleven & " = ",
                                                                       TextDecoder.Decode("", 61576),
                                                                       TextDecoder.Decode("", 61858) & Math.Round(TrapTopPercent, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58737),
                                                                       TextDecoder.Decode("", 62234),
                                                                       TextDecoder.Decode("", 60975),
                                                                       "=" & vbTab,
                                                                       Math.Round(SigmaH, BinaryResources.GetInt(2)),
                                                                       General_U.Grade & ", where:")

                    rpt_Rankine_Distributed_Force.Add_OneParameterMergeTwoParameterFraction(" = ",
                                                                       TextDecoder.Decode("", 61848),
                                                                       TextDecoder.Decode("", 57455),
                                                                       TextDecoder.Decode("", 61576),
                                                                       TextDecoder.Decode("", 62701),
                                                                       TextDecoder.Decode("", 59636),
                                                                       TextDecoder.Decode("", 62234),
                                                                       TextDecoder.Decode("", 62515),
                                                                       "=" & vbTab,
                                                                       Math.Round(Sigma, BinaryResources.GetInt(2)),
                                                                       General_U.Grade)

                End If

                For k As Integer = j To ni

                    ' pEQ.yp(i) and pEQ.yp(j) are the same level because j = i.
                    q_dh_Pa(k) = SigmaH - (SigmaH - Sigma) * (pEQ.yp(i) - pEQ.yp(k)) / Lh
                    q_al_Pa(k) = SigmaH - (SigmaH - Sigma) * (pEQ.yp(i) - pEQ.yp(k)) / Lh

                Next

                q_dh_Pa(j) = BinaryResources.GetDouble(8)

                ' Trimming past j_last works exactly as in the default Hexc case: entries from
                ' j_last onward and the last yp level are set to the index-8 value.
                If (j_last < ni) Then
                    q_al_Pa(j_last) = BinaryResources.GetDouble(8)

                    For k As Integer = j_last + BinaryResources.GetInt(0) To ni
                        q_dh_Pa(k) = BinaryResources.GetDouble(8)
                        q_al_Pa(k) = BinaryResources.GetDouble(8)
                    Next

                    q_dh_Pa(N_soil_tot) = BinaryResources.GetDouble(8)
                    q_al_Pa(N_soil_tot) = BinaryResources.GetDouble(8)
                End If

            End If

        End If
    End Sub

#End Region

End Class


Partial Public Class FlowFormulas

#Region "Utilities"

    ''' <summary>
    ''' Returns one of two resource constants. The first is chosen when u.UnitSystem equals the
    ''' integer at resource index 0; any other unit system value gets the second.
    ''' </summary>
    Public Shared Function gAcceleration(ByRef u As ProjectInfoHelper.ProjectInfo2) As Double
        If u.UnitSystem = BinaryResources.GetInt(0) Then
            Return BinaryResources.GetDouble(884)
        Else
            Return BinaryResources.GetDouble(885)
        End If
    End Function

    ''' <summary>
    ''' Returns the square root of hydCond*(a - Cp_Vve) divided by IG_vol*(a + Cp_Vve)*(a -
    ''' b*Cp_Vve), where a and b are the resource values at indices 9 and 11.
    ''' </summary>
    Public Shared Function Cp_apparentVelocity(ByRef hydCond As Double, ByRef IG_vol As Double, ByRef Cp_Vve As Double) As Double
        ' Math.Sqrt returns NaN when the ratio is negative. A zero denominator gives Infinity or
        ' NaN rather than an exception, so bad inputs show up only in the returned value.
        Return (Math.Sqrt(((hydCond) * (BinaryResources.GetDouble(9) - Cp_Vve)) / ((IG_vol) * (BinaryResources.GetDouble(9) + Cp_Vve) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Cp_Vve))))
    End Function

#End Region

End Class

End Module
