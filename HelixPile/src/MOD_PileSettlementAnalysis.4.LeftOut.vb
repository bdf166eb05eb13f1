' Computes, for each pile point, the ratios of applied axial force to the geotechnical and
' structural capacities in compression and tension, and writes every step into that point's
' formula log. Forces come from the load group: the primary axial value is clamped to zero or more
' for compression, and the secondary value to zero or less for tension. They can then be increased
' by distributed trapezoidal loads and by the design pile weight. The capacity arrays in RES are
' only read here, so they must be filled before the ratio pass runs. Structural capacity itself is
' set by a dispatcher that picks the helical or the non-helical routine.
Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' MyXL and HA are indexed by the same point index as RES.IsActive, so each needs at least
        ''' one entry per pile point. When OptConsiderExistingSTRcheck is true, the structural ratio
        ''' already stored in RES (logged as the lateral check) is merged with the axial ratio
        ''' instead of being overwritten.
        ''' </summary>
        Public Sub CalculateRatiosAndPassLoads(ByRef MyL As LoadGroup, ByRef MyXL() As FormulaFormatting.FractionBuilder, ByRef DS As SummaryTableBuilder.DesignSection, OptConsiderExistingSTRcheck As Boolean, ByRef SP As Helical_Pile, ByRef RES As HelicalPileResults, ByRef HA As List(Of Helical_Analysis_Settings), ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator)

            ' The maxima are reset before the loop so that the running comparisons below start
            ' from zero, except the STR maximum, which may be carried over from the earlier check.
            RES.StressCheckMax = 0
            RES.StressCheckMaxGEO = 0
            If OptConsiderExistingSTRcheck = False Then
                RES.StressCheckMaxSTR = 0 'Only set to 0 if we don't look to existing check
            End If
            RES.StressCheckMaxGEOcomp = 0
            RES.StressCheckMaxGEOtension = 0

            ' With the indices reset to 0, point 0 is the reported location of any maximum that no
            ' point raises above zero.
            RES.iSTmaxCHK = 0
            RES.iSTmaxGEO = 0
            RES.iSTmaxSTR = 0
            RES.iSTmaxGEOcomp = 0
            RES.iSTmaxGEOtension = 0

            ' Every point up to the upper bound of IsActive is processed, whatever value its
            ' IsActive entry holds.
            Dim UT As Integer = RES.IsActive.GetUpperBound(0)
            For IP = 0 To UT 'For every pile point

                Dim ExcludeExternal As Boolean
                ' When true, the structural checks and the pile-weight addition are skipped, and
                ' the critical ratio comes from the geotechnical checks alone.
                ExcludeExternal = HA(IP).UseMobAxialForSTRcheckAxial 'Whether to take the capacity only from RC or reduce from total

                'Write Capacity
                With MyXL(IP)
                    .Add_SimpleText("Calculate stress ratios and final pile capacities")
                End With

                'Keep forces and moments as before trapezoidal loading
                RES.Fx(IP) = Math.Max(MyL.AxialPrimary(IP), 0) 'Keep forces and moments as before trapezoidal loading
                RES.FxTension(IP) = Math.Min(MyL.AxialSecondary(IP), 0) 'Keep forces and moments as before trapezoidal loading

                With MyXL(IP)
                    .Add_SimpleEqual("F", "comp", Math.Round(RES.Fx(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " total applied comp. force")
                    .Add_SimpleEqual("F", "tension", Math.Round(RES.FxTension(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " total applied tension force")
                End With

                ' The helper receives the two force entries for this point so it can add the
                ' distributed axial load to them. The forces are logged again afterwards to show
                ' the totals that include it.
                If MyTrapLoads IsNot Nothing Then
                    If MyTrapLoads.Segments.Count > 0 Then

                        AddTrapezoidalAxialLoadsToRequiredAxial(IP, DS, MyTrapLoads, RES.Fx(IP), RES.FxTension(IP))

                        With MyXL(IP)
                            .Add_SimpleEqual("F", "comp", Math.Round(RES.Fx(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " total applied comp. force with distributed axial")
                            .Add_SimpleEqual("F", "tension", Math.Round(RES.FxTension(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " total applied tension force with distributed axial")
                        End With

                    End If
                End If

                'Add Distributed Pile Weight Before Ratios
                If HA(IP).IncludePileWeight = 1 Then
                    If ExcludeExternal = False Then
                        ' The same design weight is added to both force entries below.
                        Dim PileWeight = Return_DesignPileWeight(0, DS, 1, MyXL(IP), 1, SP)

                        ' A positive weight raises the compression force and moves the negative
                        ' tension toward zero, for example -20 + 3 = -17. Tension can even become
                        ' positive, which the later Min(…, 0) clamps turn into a zero ratio.
                        RES.Fx(IP) += PileWeight
                        With MyXL(IP)
                            .Add_TwoParameterAdd("F", "comp", "F", "comp.ext", "F", "PILE.WEIGHT.DES.COMP", Math.Round(RES.Fx(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " total applied comp. force")
                        End With

                        RES.FxTension(IP) += PileWeight
                        With MyXL(IP)
                            .Add_TwoParameterAdd("F", "tension", "F", "tension.ext", "F", "PILE.WEIGHT.DES.COMP", Math.Round(RES.FxTension(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " total applied tension force")
                        End With
                    End If
                End If

                'GEO compression
                If RES.PallGEO(IP) > 0 Then
                    ' Example: Fx = 150 against PallGEO = 200 gives a ratio of 0.75.
                    RES.StressCheckGEOcomp(IP) = Math.Max(RES.Fx(IP), 0) / RES.PallGEO(IP)
                    With MyXL(IP)
                        .Add_TwoParameterFractionExtended("Stress check RAT", "GEO.COMP", "F", "comp", "", "R", "GEO.DES.COMP", "", Math.Round(RES.StressCheckGEOcomp(IP), 3), " for geo. capacity in compression",
                                                      Math.Round(RES.Fx(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF), 1, 1, Math.Round(RES.PallGEO(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF))
                    End With
                Else
                    With MyXL(IP)
                        .Add_SimpleEqual("Stress check RAT", "GEO.COMP", "100", " (set to 100 because compression geotech capacity= 0.")
                    End With
                    RES.StressCheckGEOcomp(IP) = 100 'Do 100 to make sure the pile is rejected when capacity = 0 (per Q4050)
                End If

                'GEO tension
                If RES.PallGEOtension(IP) > 0 Then
                    ' Only the tension magnitude counts. FxTension = -40 against a capacity of 80
                    ' gives 0.5, and a positive FxTension gives 0.
                    RES.StressCheckGEOtension(IP) = Math.Abs(Math.Min(RES.FxTension(IP), 0)) / RES.PallGEOtension(IP)
                    With MyXL(IP)
                        .Add_TwoParameterFractionExtended("Stress check RAT", "GEO.TENSION", "F", "tension", "", "R", "GEO.DES.TENSION", "", Math.Round(RES.StressCheckGEOtension(IP), 3), " for geo. capacity in tension",
                                                              Math.Round(Math.Abs(Math.Min(RES.FxTension(IP), 0)), MOD_3D_Project.Project3D.GeneralInfo.RoundF), 1, 1, Math.Round(RES.PallGEOtension(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF))
                    End With
                Else
                    ' For an auger pile with zero tension capacity, nothing is assigned, so
                    ' StressCheckGEOtension keeps whatever value it held before this call.
                    If SP.GeneralType <> HpGeneralType.HPL_AUGER Then 'No tension capacity with auger
                        With MyXL(IP)
                            .Add_SimpleEqual("Stress check RAT", "GEO.TENSION", "100", " (set to 100 because tension geotechnical capacity= 0.")
                        End With
                        RES.StressCheckGEOtension(IP) = 100 'Do 100 to make sure the pile is rejected when capacity = 0 (per Q4050)
                    End If
                End If
                ' The combined geotechnical ratio is the worse of compression and tension. The
                ' same expression is evaluated again before the maxima are updated.
                RES.StressCheckGEO(IP) = Math.Max(RES.StressCheckGEOcomp(IP), RES.StressCheckGEOtension(IP))

                If ExcludeExternal = False Then
                    'Structural Check for Compression
                    If RES.PallSTR(IP) > 0 Then
                        ' True means a single ratio against PallSTR. It becomes false only for a
                        ' helical pile whose anchor has an external RC section with positive
                        ' length and a point found at that depth.
                        Dim UseExternalRC = True
                        Dim iExternalRC = -1
                        If SP.GeneralType = HpGeneralType.HPL_HELICAL Then
                            If ModMain.HelicalAnchors(SP.Index).HasExternalRC And SP.Lexternal > 0 Then
                                ' A negative result is treated as no point found, which leaves the
                                ' plain compression check in use.
                                iExternalRC = RES.FindPointIndexFromTop(IP, SP.Lexternal)
                                If iExternalRC >= 0 Then UseExternalRC = False 'iExternal Refers to an UPPER point
                            End If
                        End If
                        If UseExternalRC Then
                            RES.StressCheckSTRcomp(IP) = Math.Max(RES.Fx(IP), 0) / RES.PallSTR(IP)
                            With MyXL(IP)
                                .Add_TwoParameterFractionExtended("Stress check RAT", "STR.COMP", "F", "comp", "", "P", "CAP.COMP.STR.DES", "", Math.Round(RES.StressCheckSTRcomp(IP), 3), " structural check in compression",
                                                                  Math.Round(Math.Max(RES.Fx(IP), 0), MOD_3D_Project.Project3D.GeneralInfo.RoundF), 1, 1, Math.Round(RES.PallSTR(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF))
                            End With
                        Else
                            'We have an RC section - examine capacity at helical and at RC -use worst case scenario
                            With MyXL(IP)
                                .Add_SimpleText("Helical section has an external RC section. Examine capacities at both the RC and regular helical sections:")
                            End With
                            Dim CompAxial = Math.Max(RES.Fx(IP), 0)

                            ' The RC capacity is read from the first slice result of this point's
                            ' stress results.
                            Dim RCaxial = RES.StressPoints(IP).PYpileRES(0).Pcap
                            With MyXL(IP)
                                .Add_SimpleEqual("P", "CAP.COMP.STR.DES(RC)", Math.Round(RES.StressPoints(IP).PYpileRES(0).Pcap, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " RC capacity from slice analysis")
                            End With
                            If RCaxial = 0 Then RCaxial = RES.PallSTR(IP) 'In case top of pile is at -999, RC region in slice analysis will not have capacity calculated
                            ' Example: a compression of 120 against an RC capacity of 300 gives
                            ' 0.4.
                            Dim StrCheck_RC = CompAxial / RCaxial
                            With MyXL(IP)
                                .Add_TwoParameterFractionExtended("Stress check RAT", "STR.COMP.RC", "F", "comp.top", "", "P", "CAP.COMP.STR.DES(RC)", "", Math.Round(StrCheck_RC, 3), " structural check in compression",
                                                             Math.Round(Math.Max(RES.Fx(IP), 0), MOD_3D_Project.Project3D.GeneralInfo.RoundF), 1, 1, Math.Round(RCaxial, MOD_3D_Project.Project3D.GeneralInfo.RoundF))
                            End With

                            ' The force at the end of the RC section is read at the found point.
                            ' When that point is not the first, the larger of it and the point
                            ' above is used. For example, 90 at the point and 95 above gives 95.
                            Dim XC = RES.StressPoints(IP).PYpileRES(iExternalRC).Paxial
                            If iExternalRC > 0 Then
                                XC = Math.Max(XC, RES.StressPoints(IP).PYpileRES(iExternalRC - 1).Paxial) 'Take forces to account for soil friction
                            End If
                            With MyXL(IP)
                                .Add_SimpleEqual("F", "x.BOT", Math.Round(XC, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & "force at end of RC section")
                                .Add_SimpleEqual("P", "CAP.COMP.STR.DES(HEL)", Math.Round(RES.PallSTR(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " helical only capacity")
                            End With
                            ' The helical part of the section is checked against PallSTR using the
                            ' force at the end of the RC section rather than the total top force.
                            Dim strCheck_Hel = XC / RES.PallSTR(IP)
                            With MyXL(IP)
                                .Add_TwoParameterFractionExtended("Stress check RAT", "STR.COMP.RC", "F", "comp.top", "", "P", "CAP.COMP.STR.DES(RC)", "", Math.Round(strCheck_Hel, 3), " structural check in compression",
                                                             Math.Round(Math.Max(XC, 0), MOD_3D_Project.Project3D.GeneralInfo.RoundF), 1, 1, Math.Round(RES.PallSTR(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF))
                            End With


                            ' The governing compression ratio is the worse of the two sections, so
                            ' 0.4 at RC and 0.6 at the helical section give 0.6.
                            RES.StressCheckSTRcomp(IP) = Math.Max(StrCheck_RC, strCheck_Hel)
                            With MyXL(IP)
                                .Add_TwoParameterMaxComma("Stress check RAT", "STR.COMP", "STR", "1", "STR", "2", Math.Round(RES.StressCheckSTRcomp(IP), 3), " max axial structural check")
                            End With
                        End If
                    Else
                        RES.StressCheckSTRcomp(IP) = 100 'Do 100 to make sure the pile is rejected when capacity = 0 (per Q4050)
                        With MyXL(IP)
                            .Add_SimpleEqual("Stress check RAT", "STR.COMP", "100", " (set to 100, since compression structural capacity= 0.")
                        End With
                    End If

                    'STR tension
                    If RES.PallSTRtension(IP) > 0 Then
                        ' As in the geotechnical tension check, only the magnitude of a negative
                        ' force counts against the tension capacity.
                        RES.StressCheckSTRtension(IP) = Math.Abs(Math.Min(RES.FxTension(IP), 0)) / RES.PallSTRtension(IP)
                        With MyXL(IP)
                            .Add_TwoParameterFractionExtended("Stress check RAT", "STR.TENSION", "F", "tension", "", "P", "CAP.TENSION.STR.DES", "", Math.Round(RES.StressCheckSTRtension(IP), 3), " structural check in tension",
                                                                  Math.Round(Math.Max(Math.Abs(RES.FxTension(IP)), 0), MOD_3D_Project.Project3D.GeneralInfo.RoundF), 1, 1, Math.Round(RES.PallSTRtension(IP), MOD_3D_Project.Project3D.GeneralInfo.RoundF))
                        End With
                    Else
                        RES.StressCheckSTRtension(IP) = 100 'Do 100 to make sure the pile is rejected when capacity = 0 (per Q4050)
                        With MyXL(IP)
                            .Add_SimpleEqual("Stress check RAT", "STR.TENSION", "100", " (set to 100, since design structural capacity= 0.")
                        End With
                    End If

                    If OptConsiderExistingSTRcheck Then
                        ' The axial structural ratio is the worse of compression and tension.
                        Dim SC_Struct_axial = Math.Max(RES.StressCheckSTRcomp(IP), RES.StressCheckSTRtension(IP))
                        With MyXL(IP)
                            .Add_TwoParameterMaxComma("RAR", "STR.CRIT.1", "RAT", "STR.TENSION", "RAT", "STR.COMP", Math.Round(SC_Struct_axial, 3), " critical axial structural check.")
                        End With
                        ' The ratio already stored (logged as the lateral check) is kept if it is
                        ' larger. For example, an existing 0.8 with an axial 0.6 stays 0.8.
                        Dim SC_Struct_Critical = Math.Max(RES.StressCheckSTR(IP), SC_Struct_axial)
                        With MyXL(IP)
                            .Add_TwoParameterMaxComma("RAR", "STR.CRIT", "RAT", "STR.LATERAL", "RAT", "STR.CRIT1", Math.Round(SC_Struct_Critical, 3), " critical structural check with bending.")
                        End With
                        RES.StressCheckSTR(IP) = SC_Struct_Critical
                    Else
                        ' Without the existing check, the stored structural ratio is replaced by
                        ' the axial one alone.
                        RES.StressCheckSTR(IP) = Math.Max(RES.StressCheckSTRcomp(IP), RES.StressCheckSTRtension(IP))
                        With MyXL(IP)
                            .Add_TwoParameterMaxComma("RAR", "STR.CRIT", "RAT", "STR.TENSION", "RAT", "STR.COMP", Math.Round(RES.StressCheckSTR(IP), 3), " critical structural check.")
                        End With
                    End If
                    ' Using >= means a tie moves the index to the later point. When the maximum
                    ' was not reset, the index moves only once a point reaches the carried-over
                    ' value.
                    If RES.StressCheckSTR(IP) >= RES.StressCheckMaxSTR Then
                        RES.iSTmaxSTR = IP
                        RES.StressCheckMaxSTR = Math.Max(RES.StressCheckMaxSTR, RES.StressCheckSTR(IP))
                    End If
                    RES.StressCheck(IP) = Math.Max(RES.StressCheck(IP), RES.StressCheckSTR(IP))

                End If

                ' The combined geotechnical ratio is taken again here for the maxima updates and
                ' the log line below.
                RES.StressCheckGEO(IP) = Math.Max(RES.StressCheckGEOcomp(IP), RES.StressCheckGEOtension(IP))
                'Print
                With MyXL(IP)
                    .Add_TwoParameterMaxComma("RAR", "GEO.CRIT", "RAT", "GEO.TENSION", "RAT", "GEO.COMP", Math.Round(RES.StressCheckGEO(IP), 3), " critical geotechnical check.")
                End With
                ' As with STR, a tie moves the governing GEO index to the later point.
                If RES.StressCheckGEO(IP) >= RES.StressCheckMaxGEO Then
                    RES.iSTmaxGEO = IP
                    RES.StressCheckMaxGEO = Math.Max(RES.StressCheckMaxGEO, RES.StressCheckGEO(IP))
                End If

                If RES.StressCheckGEOcomp(IP) >= RES.StressCheckMaxGEOcomp Then
                    RES.iSTmaxGEOcomp = IP
                    RES.StressCheckMaxGEOcomp = Math.Max(RES.StressCheckGEOcomp(IP), RES.StressCheckMaxGEOcomp)
                End If
                ' The strict > keeps the earlier point on ties. If every tension ratio is 0, the
                ' index stays at 0.
                If RES.StressCheckGEOtension(IP) > RES.StressCheckMaxGEOtension Then
                    RES.iSTmaxGEOtension = IP
                    RES.StressCheckMaxGEOtension = RES.StressCheckGEOtension(IP)
                End If

                If ExcludeExternal = False Then
                    ' The critical ratio is the worse of geotechnical and structural, and it
                    ' replaces the value this point held before.
                    RES.StressCheck(IP) = Math.Max(RES.StressCheckGEO(IP), RES.StressCheckSTR(IP))
                    With MyXL(IP)
                        .Add_TwoParameterMaxComma("RAR", "CRITICAL", "RAT", "GEO.CRIT", "RAT", "STR.CRIT", Math.Round(RES.StressCheck(IP), 3), " critical pile check.")
                    End With
                Else
                    ' With external capacity excluded, no structural ratio was computed for this
                    ' point, so the geotechnical ratio alone decides.
                    RES.StressCheck(IP) = RES.StressCheckGEO(IP)
                    With MyXL(IP)
                        .Add_SimpleEqual("RAR", "CRIICAL", Math.Round(RES.StressCheck(IP), 3), " set from GEO only for this check.")
                    End With
                End If
                ' The strict > keeps the first point that reaches the overall maximum.
                If RES.StressCheck(IP) > RES.StressCheckMax Then
                    RES.iSTmaxCHK = IP
                    RES.StressCheckMax = Math.Max(RES.StressCheckMax, RES.StressCheck(IP))
                End If

            Next IP

        End Sub

        ''' <summary>
        ''' Dispatches on SP.IsHelical to the helical or non-helical routine. Unlike the ratio pass,
        ''' it takes one formula builder and one settings object rather than per-point lists.
        ''' </summary>
        Public Sub SetAxialStructuralCapacity(ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef MyN As Integer, ByRef HP() As Helical_Anchor, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef RES As HelicalPileResults)
            If SP.IsHelical Then
                SetAxialStructuralCapacity_Helical(DS, SP, HA, MyN, HP, MyXL, RES)
            Else
                SetAxialStructuralCapacity_NH(DS, MyN, MyXL, HA, SP, RES)
            End If
        End Sub

    End Class

End Module
