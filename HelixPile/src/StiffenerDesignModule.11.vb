' Checks a steel connection's stiffeners against allowable-stress limits and writes the outcome
' into the results object passed by reference. CheckStiffenerASD takes its governing forces from
' the equation list already held in R.STIFFEQ, so that list must be filled before the call. It
' then checks minimum height, thickness and width, required plate area, buckling stress and weld
' capacity in turn. Every failed check sets the summary flag and appends a warning, and
' SallColumnASD_E2 supplies the critical stress for the buckling step. Every coefficient comes
' from a BinaryResources lookup, and ST is changed in place when the stiffener width is clamped.
Partial Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner

        ''' <summary>
        ''' Su_pr sizes the required area, the larger absolute value of Su_pr and Su_pu drives the
        ''' buckling stress, Su_pu alone drives the tension force check, and Omega divides both the
        ''' stress and the weld demands.
        ''' </summary>
        Public Sub CheckStiffenerASD(ByRef ST As SteelConnection.ConnectionInput, ByVal S_pu As Double, ByVal Su_pr As Double, ByVal Su_pu As Double, ByVal Omega As Double, ByRef R As SteelConnection.ConnectionResults)

            Dim BfEff As Double, DEff As Double
            Dim St_H_min As Double, St_T_min As Double, St_T_min2 As Double, St_W_min As Double
            Dim As_pu As Double, As_provided As Double, Fy_st As Double
            Dim StiffSpacin As Double, Sqw As Double, Sxw As Double, A_column As Double, E_column As Double
            Dim sa_psi As Double, Fcr_psi As Double, Fnt_kN As Double
            Dim Fnw_ASD As Double, Pew As Double, Pns_250 As Double, Wc_stif_kN As Double
            ' Both flags start from the same table value, and later branches that find a failure
            ' overwrite StiffSummary.OK.
            R.StiffSummary.OK = BinaryResources.GetInt(0) <> 0
            R.UseStiffeners = BinaryResources.GetInt(0) <> 0

            ' ST is passed ByRef, so clamping the width to the clear depth between the beam
            ' flanges also changes the caller's input.
            If ST.Stiffener.Width > ST.Beam.D - BinaryResources.GetDouble(11) * ST.Beam.tf Then ST.Stiffener.Width = ST.Beam.D - BinaryResources.GetDouble(11) * ST.Beam.tf

            ' These are declared As Object, so the Math.Max and Math.Round calls below convert
            ' them late; each ends up as the largest demand found in the loop.
            Dim V_puT As Object = BinaryResources.GetInt(1)
            Dim V_puC As Object = BinaryResources.GetInt(1)
            For Each eq In R.STIFFEQ
                ' Only equations up to the GetInt(20) index add to the tension and compression
                ' maxima; with no such equation, both keep their starting table value.
                If eq.Equation <= BinaryResources.GetInt(20) Then
                    V_puT = Math.Max(CDbl(V_puT), eq.StiffenerForceReqT)
                    V_puC = Math.Max(CDbl(V_puC), eq.StiffenerForceReqC)
                End If
            Next
            R.StiffSummary.StiffenerForceReqT = Math.Round(V_puT, BinaryResources.GetInt(3))
            R.StiffSummary.StiffenerForceReqC = Math.Round(V_puC, BinaryResources.GetInt(3))

            'Minimum Stiffener Height
            If ST.IsRigid = False Then
                Select Case ST.SectionIndex
                    Case BinaryResources.GetInt(0)
                        ' CDbl of a Boolean gives 0 for False, so with HasFlangeStiffener False
                        ' the cosine argument is zero and BfEff equals SecondaryBeam.bf exactly;
                        ' True gives -1, and since cosine is even, the sign does not matter.
                        BfEff = ST.SecondaryBeam.bf / Math.Cos(CDbl(ST.HasFlangeStiffener) * ST.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    Case BinaryResources.GetInt(3)
                        BfEff = ST.SecondaryBeam.bf / Math.Cos(CDbl(ST.HasFlangeStiffener) * ST.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        DEff = ST.SecondaryBeam.D / Math.Cos(CDbl(ST.HasWebStiffener) * ST.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        ' For this section both the flange and depth projections are computed, and
                        ' the larger one governs.
                        BfEff = Math.Max(BfEff, DEff)
                End Select
                ' Capped at the beam flange width; for a SectionIndex matching neither case, BfEff
                ' stays at its default zero, and Min keeps it zero for a positive bf.
                BfEff = Math.Min(BfEff, ST.Beam.bf)
            End If
            ' When ST.IsRigid is True, BfEff is never assigned, so only the web-thickness term
            ' sets the minimum height.
            St_H_min = BfEff / BinaryResources.GetDouble(43) - ST.Beam.tw / BinaryResources.GetDouble(11)

            If St_H_min > ST.Stiffener.Height Then
                R.StiffSummary.OK = BinaryResources.GetInt(1) <> 0
                R.TextWarnings.Add("Warning: The Available Stiffener height = " & CStr(ST.Stiffener.Height) & " mm " & " < " & CStr(St_H_min) & " mm" & vbNewLine)
            End If
            ' The unrounded value drives the check above, and only the stored summary value is
            ' rounded.
            R.StiffStageSummary.Hmin = Math.Round(St_H_min, BinaryResources.GetInt(2))

            'Minimum Stiffener Thickness as per AISC Spec.
            St_T_min = BinaryResources.GetDouble(17) * ST.SecondaryBeam.tf / Math.Cos(CDbl(ST.HasWebStiffener) * ST.PlateGap)
            ' A second thickness bound scales with stiffener height and beam yield strength, and
            ' the larger of the two governs.
            St_T_min2 = ST.Stiffener.Height * ST.Beam.Fy ^ BinaryResources.GetDouble(17) / BinaryResources.GetDouble(201)
            St_T_min = Math.Max(St_T_min, St_T_min2)

            If St_T_min > ST.Stiffener.T Then
                R.StiffSummary.OK = BinaryResources.GetInt(1) <> 0
                R.TextWarnings.Add("Warning: The Available Stiffener thickness = " & CStr(ST.Stiffener.T) & " mm " & " < " & CStr(St_T_min) & " mm" & vbNewLine)
            End If
            R.StiffStageSummary.Tmin = Math.Round(St_T_min, BinaryResources.GetInt(2))

            ' St_W_min starts at zero and only grows, so with no equation carrying a force above
            ' the threshold, the width minimum stays zero and the check below passes.
            For Each eq In R.STIFFEQ
                If eq.Equation <= BinaryResources.GetInt(18) Then
                    If eq.StiffenerForceReqT > BinaryResources.GetDouble(8) Or eq.StiffenerForceReqC > BinaryResources.GetDouble(8) Then
                        ' Equations up to the GetInt(18) index require a fraction of the clear
                        ' depth between flanges.
                        St_W_min = Math.Max(St_W_min, (ST.Beam.D - BinaryResources.GetDouble(11) * ST.Beam.tf) / BinaryResources.GetDouble(11))
                    End If
                ElseIf eq.Equation = BinaryResources.GetInt(19) Then ' for stiffened Connection, where no stress reversal occurs
                    If eq.StiffenerForceReqT > BinaryResources.GetDouble(8) Or eq.StiffenerForceReqC > BinaryResources.GetDouble(8) Then
                        ' This equation index requires the full clear depth, the same limit the
                        ' width was clamped to at the top.
                        St_W_min = Math.Max(St_W_min, ST.Beam.D - BinaryResources.GetDouble(11) * ST.Beam.tf)
                    End If
                End If
            Next
            ' Both sides are rounded to the same number of digits first, so floating-point noise
            ' after the clamp does not raise a width warning.
            If Math.Round(ST.Stiffener.Width, BinaryResources.GetInt(3)) < Math.Round(St_W_min, BinaryResources.GetInt(3)) Then
                R.StiffSummary.OK = BinaryResources.GetInt(1) <> 0
                R.TextWarnings.Add("Warning: The Available Stiffener width = " & CStr(ST.Stiffener.Width) & " mm " & " < " & CStr(St_W_min) & " mm" & vbNewLine)
            End If
            R.StiffStageSummary.Wmin = Math.Round(St_W_min, BinaryResources.GetInt(2))

            'Stiffener/Continuity Plate Area
            As_pu = BinaryResources.GetDouble(8)
            As_provided = BinaryResources.GetDouble(11) * ST.Stiffener.Width * ST.Stiffener.T
            Fy_st = ST.Beam.Fy

            ' Required area is computed only when Su_pr exceeds the threshold; otherwise As_pu
            ' keeps its starting table value and no area warning is possible.
            If Su_pr > BinaryResources.GetDouble(8) Then
                ' The web's own resistance over its bearing length (S_pu plus a multiple of k,
                ' times tw and Fy) is taken from the demand, and the remainder divided by
                ' stiffener yield gives the area the plates must carry.
                As_pu = (Su_pr - (ST.Beam.Fy * ST.Beam.tw * (S_pu + BinaryResources.GetDouble(60) * ST.Beam.k))) / Fy_st
                As_pu = Math.Max(BinaryResources.GetDouble(8), As_pu)

                If As_pu < As_provided Then
                    ' The passing branch writes only while the flag is still True, so it never
                    ' clears a failure recorded by an earlier check; the buckling, tension and
                    ' weld checks use the same guard.
                    If R.StiffSummary.OK = True Then R.StiffSummary.OK = BinaryResources.GetInt(0) <> 0
                Else
                    R.StiffSummary.OK = BinaryResources.GetInt(1) <> 0
                    R.TextWarnings.Add("Warning: The Available Stiffener Area is not sufficient" & vbNewLine)
                End If
            End If
            R.StiffStageSummary.AstMin = As_pu
            R.StiffStageSummary.AstProvided = As_provided
            R.StiffStageSummary.ForceCprovided = Math.Round(As_provided * Fy_st, BinaryResources.GetInt(3))

            ' This replaces the tension force stored from the equation maxima earlier with the
            ' force carried by the required area.
            R.StiffSummary.StiffenerForceReqT = Math.Round(As_pu * Fy_st, BinaryResources.GetInt(3))

            Dim IsStiffNeedsToBeDesigned As Boolean = BinaryResources.GetInt(1) <> 0

            For Each eq In R.STIFFEQ 'Each equation
                Select Case eq.Equation
                    ' Buckling is designed only if an equation in the GetInt(15) to GetInt(16)
                    ' range, or GetInt(19), carries a nonzero force.
                    Case BinaryResources.GetInt(15) To BinaryResources.GetInt(16), BinaryResources.GetInt(19)
                        'Rare occurance where Stiff forces are zero (e.g. stiffener only needed for eccentricity action...
                        If eq.StiffenerForceReqT > BinaryResources.GetDouble(8) Or eq.StiffenerForceReqC > BinaryResources.GetDouble(8) Then IsStiffNeedsToBeDesigned = BinaryResources.GetInt(0) <> 0
                End Select
            Next

            ' Reset first, so the stored stress fields have a defined value even when the buckling
            ' check is skipped.
            R.StiffStageSummary.StiffenerStress = BinaryResources.GetDouble(8)
            R.StiffStageSummary.StiffenerStressMax = BinaryResources.GetDouble(8)
            If IsStiffNeedsToBeDesigned Then
                'Column Buckling (E2)
                Select Case ST.PlateEdgeMode
                    Case BinaryResources.GetInt(0)
                        Sqw = BinaryResources.GetDouble(95) * ST.Beam.tw
                    Case BinaryResources.GetInt(0) + 1
                        Sqw = BinaryResources.GetDouble(288) * ST.Beam.tw
                    Case BinaryResources.GetInt(0) + 2
                        ' In this mode the web strip depends on clear spacing: the span less a
                        ' share of the secondary member's projected size, compared with beam
                        ' depth.
                        StiffSpacin = ST.SpanLength
                        If ST.SectionIndex = BinaryResources.GetInt(0) Then StiffSpacin -= BinaryResources.GetDouble(17) * ST.SecondaryBeam.bf / Math.Cos(CDbl(ST.HasWebStiffener) * ST.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        If ST.SectionIndex = BinaryResources.GetInt(3) Then StiffSpacin -= BinaryResources.GetDouble(17) * ST.SecondaryBeam.D / Math.Cos(CDbl(ST.HasFlangeStiffener) * ST.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        ' If StiffSpacin equals Beam.D exactly, neither line assigns, and Sqw
                        ' keeps its default of zero, as it does for any unmatched PlateEdgeMode.
                        If StiffSpacin < ST.Beam.D Then Sqw = BinaryResources.GetDouble(95) * ST.Beam.tw
                        If StiffSpacin > ST.Beam.D Then Sqw = BinaryResources.GetDouble(288) * ST.Beam.tw
                End Select

                ' The web strip is shared among the plates; with Double division, an Nplates of
                ' zero gives an infinite Sxw and A_column.
                Sqw /= ST.Nplates

                ' Section property of the cross-shaped column: the stiffener pair spanning both
                ' outstands plus the web, and the web strip across its thickness, both raised to
                ' the same table exponent.
                Sxw = ST.Stiffener.T * ((BinaryResources.GetDouble(11) * ST.Stiffener.Height + ST.Beam.tw) ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95) + Sqw * (ST.Beam.tw ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)
                A_column = ST.Stiffener.Height * ST.Stiffener.T * BinaryResources.GetDouble(11) + Sqw * ST.Beam.tw
                E_column = BinaryResources.GetDouble(234)
                ' The larger absolute demand, divided by the column area and then by Omega, gives
                ' the acting stress.
                sa_psi = Math.Max(Math.Abs(Su_pr), Math.Abs(Su_pu)) / A_column / Omega
                ' Stiffener width is passed as the length argument b, and Sxw is passed in the bf
                ' slot, so the function's slenderness uses Sxw over A_column.
                Fcr_psi = SallColumnASD_E2(ST, E_column, ST.Stiffener.Width, Sxw, A_column, ST.Beam.Fy, BinaryResources.GetDouble(624))
                If sa_psi < Fcr_psi Then
                    If R.StiffSummary.OK = True Then R.StiffSummary.OK = BinaryResources.GetInt(0) <> 0
                Else
                    R.StiffSummary.OK = BinaryResources.GetInt(1) <> 0
                    R.TextWarnings.Add("Warning: Stress = " & CStr(Math.Round(sa_psi, BinaryResources.GetInt(3))) & "ksi" & " > " & CStr(Math.Round(Fcr_psi, BinaryResources.GetInt(3))) & "ksi" & vbNewLine)
                End If
                R.StiffStageSummary.StiffenerStress = Math.Round(sa_psi, BinaryResources.GetInt(3))
                R.StiffStageSummary.StiffenerStressMax = Math.Round(Fcr_psi, BinaryResources.GetInt(3))
            End If

            'Column  Yield (E6)
            R.StiffStageSummary.ForceTprovided = Math.Round(BinaryResources.GetDouble(51) * ST.Stiffener.Height * ST.Stiffener.T * ST.Beam.Fy, BinaryResources.GetInt(3))

            'Stiffeners Welds

            If V_puT > BinaryResources.GetInt(1) Then
                'Force T Check
                'Force T may result from less critical load combination than Code Check. So it is ok to check some units of capacity
                Fnt_kN = BinaryResources.GetDouble(111) * ST.Stiffener.Height * ST.Stiffener.T * ST.Beam.Fy

                ' Twice Fnt_kN is the limit the absolute Su_pu must stay below.
                If Math.Abs(Su_pu) < BinaryResources.GetDouble(11) * Fnt_kN Then
                    If R.StiffSummary.OK = True Then R.StiffSummary.OK = BinaryResources.GetInt(0) <> 0
                Else
                    R.StiffSummary.OK = BinaryResources.GetInt(1) <> 0
                    R.TextWarnings.Add("Warning: Weld capacity ratio uti > 1.0" & vbNewLine)
                End If
            End If

            ' Used as the leading factor of the nominal weld strength in both designation cases
            ' below.
            Dim CapSilindirikm As Double = BinaryResources.GetDouble(9)
            'Shear Capacity of weld
            Select Case ST.WeldDesignation
                ' Select Case runs the first matching case, so the literal 0 is tested before the
                ' table-driven case; any other WeldDesignation leaves Fnw_ASD at zero and gives no
                ' weld capacity.
                Case 0
                    Fnw_ASD = CapSilindirikm * BinaryResources.GetDouble(1780) * BinaryResources.GetDouble(487)
                Case BinaryResources.GetInt(0)
                    Fnw_ASD = CapSilindirikm * BinaryResources.GetDouble(1780) * BinaryResources.GetDouble(487) * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(89)
            End Select
            'Allowable Shear Stress at Weld (N/mm2)
            Pew = Fnw_ASD * ST.Stiffener.Weld

            'Shear Yielding on Stiffener
            Pns_250 = BinaryResources.GetDouble(22) * ST.Stiffener.Weld * ST.Beam.Fy
            ' The weld strength per unit length is the lesser of the weld shear value and shear
            ' yielding of the stiffener base metal.
            If Pns_250 < Pew Then Pew = Pns_250

            'Weld Capacity of Stiffener
            Wc_stif_kN = Pew * ST.Stiffener.Width

            ' Both the stored capacity and the checks below apply the same GetDouble(15) factor to
            ' Wc_stif_kN.
            R.StiffenerRes.WeldCapacity = Math.Round(BinaryResources.GetDouble(15) * Wc_stif_kN, BinaryResources.GetInt(3))

            ' The reported demand is the larger of the two directions over Omega, while each
            ' direction is still checked separately below.
            R.StiffenerRes.WeldCapacityMin = Math.Round(Math.Max(V_puT, V_puC) / Omega, BinaryResources.GetInt(3))
            If BinaryResources.GetDouble(15) * Wc_stif_kN < V_puT / Omega Then
                R.StiffSummary.OK = BinaryResources.GetInt(1) <> 0
                R.StiffenerRes.OK = BinaryResources.GetInt(1) <> 0
                R.TextWarnings.Add("Stiffener: Weld Capacity ratio uti > 1.0" & vbNewLine)
            Else
                R.StiffenerRes.OK = BinaryResources.GetInt(0) <> 0
                ' The note about extra weld on the column web is added only when the summary is
                ' still True and a tension demand above the starting value exists.
                If R.StiffSummary.OK = True And V_puT > BinaryResources.GetInt(1) Then
                    R.StiffSummary.OK = BinaryResources.GetInt(0) <> 0
                    R.TextWarnings.Add("Stiffener: OK due to More Weld on Column Web" & vbNewLine)
                End If
            End If

            ' StiffenerRes.OK is assigned again here, so its final value comes from this
            ' compression comparison; StiffSummary.OK still keeps any earlier failure through its
            ' guard.
            If BinaryResources.GetDouble(15) * Wc_stif_kN < V_puC / Omega Then
                R.StiffSummary.OK = BinaryResources.GetInt(1) <> 0
                R.StiffenerRes.OK = BinaryResources.GetInt(1) <> 0
                R.TextWarnings.Add("Stiffener: Weld Capacity ratio uti > 1.0" & vbNewLine)
            Else
                R.StiffenerRes.OK = BinaryResources.GetInt(0) <> 0
                If R.StiffSummary.OK = True And V_puC > BinaryResources.GetInt(1) Then
                    R.StiffSummary.OK = BinaryResources.GetInt(0) <> 0
                End If
            End If

            ' Exactly one closing line is appended, based on the summary flag after every check
            ' has run.
            If R.StiffSummary.OK Then
                R.TextWarnings.Add("Stiffeners are OK. For details check Stiffener Sheet...")
            Else
                R.TextWarnings.Add("Stiffeners are NOT OK. For details check Stiffener Sheet...")
            End If

        End Sub

        ''' <summary>
        ''' Parameter names differ from what callers pass: bf receives a section property and b a
        ''' length, and the Double result is returned boxed as Object.
        ''' </summary>
        Function SallColumnASD_E2(ByRef CS As SteelConnection.ConnectionInput, ByVal E As Double, ByVal b As Double, ByVal bf As Double, ByVal A As Double, ByVal Fy As Double, ByVal _k As Double) As Object
            ' Fcr defaults to zero, and that zero is what the function returns if an exception
            ' occurs before Fcr is assigned, because the empty Catch swallows it.
            Dim Fcr As Double   'Critical stress

            Try
                Dim SlenderLimit As Double
                ' The section property over the area, raised to a table exponent, gives the
                ' radius-style term for slenderness.
                Dim slender As Double = (bf / A) ^ BinaryResources.GetDouble(17)
                ' The limit depends only on the table factor _k and the yield strength Fy, not on
                ' geometry.
                SlenderLimit = (BinaryResources.GetDouble(951) * _k / Fy) ^ BinaryResources.GetDouble(17)
                ' Fe grows with E and the length b, and falls as the radius-style term grows.
                Dim Fe As Double = E * b / slender

                ' Above the limit, Fcr depends only on _k and Fe and not on Fy; otherwise it is a
                ' yield-based expression in the ratio of Fe to the limit.
                If Fe > SlenderLimit Then
                    Fcr = BinaryResources.GetDouble(933) * _k / (BinaryResources.GetDouble(113) * Fe ^ BinaryResources.GetDouble(11))
                Else
                    Fcr = (BinaryResources.GetDouble(9) - Fe ^ BinaryResources.GetDouble(11) / (BinaryResources.GetDouble(11) * SlenderLimit ^ BinaryResources.GetDouble(11))) * Fy / (BinaryResources.GetDouble(952) + BinaryResources.GetDouble(43) * Fe / (BinaryResources.GetDouble(93) * SlenderLimit) - Fe ^ BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(93) * SlenderLimit ^ BinaryResources.GetDouble(43)))
                End If
            Catch

            End Try
            Return Fcr
        End Function
    End Class

End Module
