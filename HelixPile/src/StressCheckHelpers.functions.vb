''' <summary>
''' Computes utilization ratios and governing values for concrete slab and support checks by
''' comparing applied loads, moments and deflections against capacities from the SectionModule
''' envelope routines. Each check first looks up reference capacities at the resource value at index
''' 8. It then refines them per entry when the applied values call for it, and falls back to
''' resource values whenever a lookup throws. Every result is written into arrays or structures the
''' caller passes ByRef. The methods share no state beyond the module's resource reads, so they can
''' be called in any order.
''' </summary>
Module StressCheckHelpers

    ''' <summary>
    ''' Evaluated once, when the module's shared fields are first initialized; true when the
    ''' resource integer at index 0 is nonzero.
    ''' </summary>
    Public IsEnabled As Boolean = BinaryResources.GetInt(0) <> 0
    Public DisplayName As String

    Public Class SlabStressChecker
        ''' <summary>
        ''' Reduces the per-case ratio arrays for one support entry into a single utilization, plus
        ''' governing values and a minimum deflection. UtilizationStr is written in both branches,
        ''' while AuxValue4, AuxValue9 and AuxValue10 are written only for active entries. None of
        ''' the index loops is guarded, so arrays shorter than the fixed combination range raise an
        ''' out-of-range exception to the caller.
        ''' </summary>
        Public Sub DetermineSlabSupportRatios(ByRef support As SoilReinforcement.Support, ByRef index As Integer, ByRef loadRatios() As Double, ByRef envelopeRatios(,) As Double, ByRef combinationRatios(,) As Double,
                                              ByRef combinationValues(,) As Double, ByRef deflections() As Double, ByRef auxValues() As Double)
            Dim i As Integer
            Dim maxRatio As Double
            ' Inactive entries skip all scanning and get the resource double at index 8 as their
            ' utilization; their aux values keep whatever they held before.
            If support.IsActive(index) Then
                Dim current As Double = BinaryResources.GetDouble(8)
                Dim governingValue As Double
                Dim frequentMinDeflection As Double
                Dim qpptMinDeflection As Double
                ' maxRatio is a Double declared without a value, so it starts at 0. Each row
                ' contributes the larger of its load ratio and its envelope ratio, for example 0.4
                ' and 0.7 give 0.7, and the running maximum keeps the largest of these.
                For i = BinaryResources.GetInt(1) To loadRatios.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    current = Math.Max(loadRatios(i), envelopeRatios(i, BinaryResources.GetInt(1)))
                    maxRatio = Math.Max(current, maxRatio)
                Next
                ' Combination rows in the fixed resource-indexed range are folded into the same
                ' maximum, so the first dimension of combinationRatios must reach the resource
                ' integer at index 19.
                For i = BinaryResources.GetInt(2) To BinaryResources.GetInt(19) Step BinaryResources.GetInt(0)
                    maxRatio = Math.Max(combinationRatios(i, BinaryResources.GetInt(1)), maxRatio)
                Next
                'Frequent
                i = BinaryResources.GetInt(2)
                ' The group is seeded with its first row so the search compares real values; the
                ' strict greater-than then keeps the earliest row on ties, for example ratios 0.5,
                ' 0.8, 0.8 take the governing value from the second row.
                current = combinationRatios(i, BinaryResources.GetInt(1))
                governingValue = combinationValues(i, BinaryResources.GetInt(1))
                ' Starting from the first row's absolute deflection, rather than a default 0, lets
                ' Math.Min find the true smallest magnitude in the group.
                frequentMinDeflection = Math.Abs(deflections(i))
                For i = BinaryResources.GetInt(2) To BinaryResources.GetInt(16) Step BinaryResources.GetInt(0)
                    If combinationRatios(i, BinaryResources.GetInt(1)) > current Then
                        current = combinationRatios(i, BinaryResources.GetInt(1))
                        governingValue = combinationValues(i, BinaryResources.GetInt(1))
                    End If
                    frequentMinDeflection = Math.Min(frequentMinDeflection, Math.Abs(deflections(i)))
                Next
                ' The governing value is the combination value paired with the highest ratio in
                ' the first group, not the highest value itself.
                support.AuxValue9(index) = governingValue
                'Qppt
                i = BinaryResources.GetInt(17)
                ' The second group is scanned the same way, starting from the row at resource
                ' index 17 with its own seeded ratio, value and deflection.
                current = combinationRatios(i, BinaryResources.GetInt(1))
                governingValue = combinationValues(i, BinaryResources.GetInt(1))
                qpptMinDeflection = Math.Abs(deflections(i))
                For i = BinaryResources.GetInt(17) To BinaryResources.GetInt(19) Step BinaryResources.GetInt(0)
                    If combinationRatios(i, BinaryResources.GetInt(1)) > current Then
                        current = combinationRatios(i, BinaryResources.GetInt(1))
                        governingValue = combinationValues(i, BinaryResources.GetInt(1))
                    End If
                    qpptMinDeflection = Math.Min(qpptMinDeflection, Math.Abs(deflections(i)))
                Next
                support.AuxValue10(index) = governingValue
                ' Only the smaller of the two groups' minimum deflection magnitudes is kept.
                support.AuxValue4(index) = Math.Min(qpptMinDeflection, frequentMinDeflection)
            Else
                maxRatio = BinaryResources.GetDouble(8)
            End If
            support.UtilizationStr(index) = maxRatio
        End Sub
        ''' <summary>
        ''' Computes, for each point, the capacities and a utilization ratio from parallel moment
        ''' and axial arrays, and writes them into three output arrays at the same index. The loop
        ''' bound comes from moments, so every other array must be at least as long. useLoadVector
        ''' chooses between separate sign-based capacity lookups and a single load-vector lookup.
        ''' </summary>
        Public Sub UltimateMoments_STRChecksStageMultiplePoints(ByRef section As SectionModule.ConcreteSection, ByRef useLoadVector As Boolean, ByRef moments() As Double, ByRef axialLoads() As Double, ByRef momentCapacities() As Double, ByRef loadCapacities() As Double, ByRef utilizationRatios() As Double)
            Dim Pcap As Double, Pcapz As Double, MX_Pzero As Double, MY_Pzero As Double
            Dim i As Integer, UCR_P_oMX_oMY As Double
            Try
                ' Both reference lookups swallow exceptions, so a failure leaves the capacity at
                ' its Double default of 0 for every point.
                SectionModule.DetermineAllowableAxialLoadFromEnvelope(section, Pcap, Pcapz, BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0)
            Catch ex As Exception
            End Try
            Try
                SectionModule.DetermineAllowableMomentsFromEnvelope(section, MY_Pzero, MX_Pzero, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0)
            Catch ex As Exception
            End Try
            Try
                'STRength Allowables
                Dim tLoadCap As Double, CLoadCap As Double, tMomcap As Double, cMomCap As Double, ActMomCap As Double, Act_LoadCap As Double
                ' Capacities are reset from the reference values at the start of each point, so a
                ' refinement made for one point never carries over to the next.
                For i = BinaryResources.GetInt(1) To moments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    cMomCap = MX_Pzero
                    tMomcap = MY_Pzero
                    tLoadCap = Pcapz
                    CLoadCap = Pcap
                    Act_LoadCap = tLoadCap
                    ActMomCap = tMomcap
                    UCR_P_oMX_oMY = BinaryResources.GetDouble(8)
                    'For now, the allowable capacities are consistent across all of the sections in this stage
                    If (If(moments(i) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Or (If(axialLoads(i) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Then
                        If useLoadVector = False Then
                            Try
                                ' Refined capacities go into the same slots the reference call
                                ' filled, with tMomcap in the slot MY_Pzero received, so the reset
                                ' above and the refinement stay aligned.
                                SectionModule.DetermineAllowableMomentsFromEnvelope(section, tMomcap, cMomCap, moments(i), BinaryResources.GetInt(0) <> 0)
                            Catch ex As Exception
                                cMomCap = BinaryResources.GetDouble(8)
                                tMomcap = BinaryResources.GetDouble(8)
                            End Try
                            Try
                                SectionModule.DetermineAllowableAxialLoadFromEnvelope(section, CLoadCap, tLoadCap, axialLoads(i), BinaryResources.GetInt(0) <> 0)
                            Catch ex As Exception
                                CLoadCap = BinaryResources.GetDouble(8)
                                tLoadCap = BinaryResources.GetDouble(8)
                            End Try
                            ' The sign of the axial load picks which moment capacity applies, and
                            ' the sign of the moment picks which load capacity applies, both
                            ' measured against the resource double at index 8.
                            If axialLoads(i) >= BinaryResources.GetDouble(8) Then
                                ActMomCap = tMomcap
                            Else
                                ActMomCap = cMomCap
                            End If
                            If moments(i) >= BinaryResources.GetDouble(8) Then
                                Act_LoadCap = Math.Abs(tLoadCap)
                            Else
                                Act_LoadCap = Math.Abs(CLoadCap)
                            End If
                            Try
                                ' Double division by zero gives Infinity or NaN rather than
                                ' raising, so a zero capacity produces a non-finite ratio instead
                                ' of reaching the catch.
                                UCR_P_oMX_oMY = Math.Max(Math.Abs(moments(i) / Act_LoadCap), Math.Abs(axialLoads(i) / ActMomCap))
                            Catch ex As Exception
                                UCR_P_oMX_oMY = BinaryResources.GetDouble(88)
                            End Try
                        Else
                            ' This call has no Try of its own, so an exception here jumps to the
                            ' outer catch and leaves this point and every later point without
                            ' outputs.
                            SectionModule.DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(section, Act_LoadCap, ActMomCap, CLoadCap, cMomCap, axialLoads(i), moments(i), BinaryResources.GetInt(0) <> 0)
                            Try
                                ' The ratio compares the magnitude of the applied load vector with
                                ' the magnitude of the capacity vector along the same direction,
                                ' each built with the resource exponent at index 11.
                                UCR_P_oMX_oMY = Math.Sqrt((axialLoads(i) ^ BinaryResources.GetDouble(11) + moments(i) ^ BinaryResources.GetDouble(11))) / Math.Sqrt((Act_LoadCap ^ BinaryResources.GetDouble(11) + ActMomCap ^ BinaryResources.GetDouble(11)))
                            Catch ex As Exception
                                UCR_P_oMX_oMY = BinaryResources.GetDouble(88)
                            End Try
                        End If
                    End If
                    ' These are written for every point, whether or not it was refined.
                    momentCapacities(i) = ActMomCap
                    loadCapacities(i) = Act_LoadCap
                    utilizationRatios(i) = UCR_P_oMX_oMY
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Stores per-load allowable moments in each result's Eccentricity and SlendernessRatio
        ''' fields. The loop bound comes from results, so loads must be at least as long.
        ''' </summary>
        Public Sub SlabAllowableMoments_STRChecks(ByRef section As SectionModule.ConcreteSection, ByRef loads() As BeamLoadFunctions.BeamLoad, ByRef results() As SlabDesign.ConcreteCheckResults)
            Dim i As Integer, MY_Pzero As Double, MX_Pzero As Double
            Try
                SectionModule.DetermineAllowableMomentsFromEnvelope(section, MX_Pzero, MY_Pzero, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0)
            Catch ex As Exception
            End Try
            Try
                Dim tMoment As Double
                Dim cMoment As Double
                For i = BinaryResources.GetInt(1) To results.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    ' When the axial force equals the resource value, the reference capacities are
                    ' reused and no lookup is made.
                    If loads(i).AxialForce = BinaryResources.GetDouble(8) Then
                        tMoment = MY_Pzero
                        cMoment = MX_Pzero
                    Else
                        Try
                            SectionModule.DetermineAllowableMomentsFromEnvelope(section, cMoment, tMoment, loads(i).AxialForce, BinaryResources.GetInt(0) <> 0)
                        Catch ex As Exception
                            tMoment = BinaryResources.GetDouble(8)
                            cMoment = BinaryResources.GetDouble(8)
                        End Try
                    End If
                    results(i).Eccentricity = tMoment
                    results(i).SlendernessRatio = cMoment
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Combines axial, moment and interaction ratios into each result's StressCheck, and stores
        ''' the axial capacity it used in Pcap. LoadBasisPcap rescales every capacity, and
        ''' TrueStressCheck chooses between overwriting StressCheck and keeping the larger of the
        ''' old and new values.
        ''' </summary>
        Public Sub Slab_CombinedSTRChecks(ByRef section As SectionModule.ConcreteSection, ByRef loads() As BeamLoadFunctions.BeamLoad, ByRef results() As SlabDesign.ConcreteCheckResults, ByRef LoadBasisPcap As Double, ByRef TrueStressCheck As Boolean)
            Dim i As Integer, j As Integer, MXcap As Double, Mzcap As Double, Pcap As Double, Pcapz As Double
            Dim Pact As Double, Mxact As Double
            Try
                SectionModule.DetermineAllowableAxialLoadFromEnvelope(section, Pcap, Pcapz, BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0)
            Catch ex As Exception
            End Try
            Try
                SectionModule.DetermineAllowableMomentsFromEnvelope(section, Mzcap, MXcap, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0)
            Catch ex As Exception
            End Try
            ' The loop bound comes from loads, so results must reach the same upper index.
            j = loads.GetUpperBound(BinaryResources.GetInt(1))
            Try
                'STRength Allowables
                Dim tLoadCap As Double, CLoadCap As Double, tMomcap As Double, cMomCap As Double, ActMomCap As Double, Act_LoadCap As Double
                Dim UCR_P_o_Mcom As Double, UCR_Mx As Double, NewMcapMult As Double, UCR_Val As Double
                Dim act_strength_UCR As Double, act_CLoadCap As Double, act_MCapx_MCom As Double, act_PCap_MCom As Double
                Dim act_Mcax_Pcap As Double, Pcap_act_comb As Double, Mzcap_Pcap As Double, Mzcap_MCom As Double
                For i = BinaryResources.GetInt(1) To j Step BinaryResources.GetInt(0)
                    Pact = loads(i).AxialForce
                    Mxact = loads(i).MomentX
                    UCR_P_o_Mcom = BinaryResources.GetDouble(8)
                    ' Every capacity is reset to its reference value for each load, so the
                    ' refinements below apply only when both applied values differ from the
                    ' resource value.
                    cMomCap = MXcap
                    tMomcap = Mzcap
                    CLoadCap = Pcap
                    tLoadCap = Pcapz
                    ActMomCap = Mzcap
                    act_Mcax_Pcap = MXcap
                    Pcap_act_comb = Pcap
                    Act_LoadCap = Pcapz
                    If Pact <> BinaryResources.GetDouble(8) AndAlso Mxact <> BinaryResources.GetDouble(8) Then
                        Try
                            SectionModule.DetermineAllowableMomentsFromEnvelope(section, tMomcap, cMomCap, Pact, BinaryResources.GetInt(1) <> 0)
                        Catch ex As Exception
                            cMomCap = BinaryResources.GetDouble(8)
                            tMomcap = BinaryResources.GetDouble(8)
                        End Try
                        Try
                            SectionModule.DetermineAllowableAxialLoadFromEnvelope(section, CLoadCap, tLoadCap, Mxact, BinaryResources.GetInt(1) <> 0)
                        Catch ex As Exception
                            CLoadCap = BinaryResources.GetDouble(8)
                            tLoadCap = BinaryResources.GetDouble(8)
                        End Try
                        Try
                            ' If this lookup throws, the combined capacities keep the reference
                            ' values assigned just above.
                            SectionModule.DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(section, Pcap_act_comb, ActMomCap,
                                        Act_LoadCap, act_Mcax_Pcap, Mxact, Pact, BinaryResources.GetInt(1) <> 0)
                        Catch ex As Exception
                        End Try
                    End If
                    ' The working copies receive the scaling below, so the refined capacities
                    ' themselves are never changed.
                    act_CLoadCap = CLoadCap
                    act_strength_UCR = tLoadCap
                    act_MCapx_MCom = tMomcap
                    act_PCap_MCom = cMomCap
                    Mzcap_Pcap = Pcap_act_comb
                    Mzcap_MCom = ActMomCap
                    ' For a load with the resource-valued axial force, the axial term of the
                    ' interaction is replaced by the resource value, and the moment capacity is
                    ' chosen by the sign of the moment.
                    If Pact = BinaryResources.GetDouble(8) Then
                        Mzcap_Pcap = BinaryResources.GetDouble(8)
                        If Mxact >= BinaryResources.GetDouble(8) Then
                            Mzcap_MCom = Math.Abs(tMomcap)
                        Else
                            Mzcap_MCom = Math.Abs(cMomCap)
                        End If
                    End If
                    ' Rescaling happens only when the basis differs from the resource double at
                    ' index 9; for example, a basis twice that value halves every working
                    ' capacity.
                    If LoadBasisPcap <> BinaryResources.GetDouble(9) Then
                        NewMcapMult = BinaryResources.GetDouble(9) / LoadBasisPcap
                        act_CLoadCap *= NewMcapMult
                        act_strength_UCR *= NewMcapMult
                        act_MCapx_MCom *= NewMcapMult
                        act_PCap_MCom *= NewMcapMult
                        Mzcap_Pcap *= NewMcapMult
                        Mzcap_MCom *= NewMcapMult
                        Pcap_act_comb *= NewMcapMult
                    End If
                    'Actual Moment Check/UCR
                    Try
                        ' A non-negative axial force is checked against the combined axial
                        ' capacity, and a negative one against the tension-side value held in
                        ' act_strength_UCR. A zero capacity yields Infinity.
                        If Pact >= BinaryResources.GetDouble(8) Then
                            UCR_Mx = Pact / Pcap_act_comb
                            results(i).Pcap = Pcap_act_comb
                        Else
                            UCR_Mx = Pact / act_strength_UCR
                            results(i).Pcap = act_strength_UCR
                        End If
                    Catch ex As Exception
                        UCR_Mx = BinaryResources.GetDouble(88)
                    End Try
                    ' UCR_P_o_Mcom is reset to the resource value for each load, so this maximum
                    ' reflects only the current load.
                    UCR_P_o_Mcom = Math.Max(UCR_P_o_Mcom, UCR_Mx)

                    Try
                        ' The moment ratio uses the capacity on the side given by the moment's
                        ' sign; a capacity equal to the resource value is replaced by the resource
                        ' fallback at index 88 instead of being divided by.
                        If Mxact >= BinaryResources.GetDouble(8) Then
                            If act_MCapx_MCom <> BinaryResources.GetDouble(8) Then
                                UCR_Mx = Math.Abs(Mxact / act_MCapx_MCom)
                            Else
                                UCR_Mx = BinaryResources.GetDouble(88)
                            End If
                        ElseIf act_PCap_MCom <> BinaryResources.GetDouble(8) Then
                            UCR_Mx = Math.Abs(Mxact / act_PCap_MCom)
                        Else
                            UCR_Mx = BinaryResources.GetDouble(88)
                        End If
                    Catch ex As Exception
                        UCR_Mx = BinaryResources.GetDouble(88)
                    End Try
                    ' An infinite axial ratio is replaced by the moment ratio only when the moment
                    ' ratio reaches the resource value at index 9; otherwise it stays infinite.
                    If Double.IsInfinity(UCR_P_o_Mcom) Then
                        If UCR_Mx >= BinaryResources.GetDouble(9) Then
                            UCR_P_o_Mcom = UCR_Mx
                        End If
                    Else
                        UCR_P_o_Mcom = Math.Max(UCR_P_o_Mcom, UCR_Mx)
                    End If

                    Try
                        ' The interaction ratio compares the applied load vector's magnitude with
                        ' the combined capacity vector's magnitude, using the same exponent as the
                        ' other vector checks.
                        UCR_Val = Math.Sqrt((Pact ^ BinaryResources.GetDouble(11) + Mxact ^ BinaryResources.GetDouble(11))) / Math.Sqrt((Mzcap_Pcap ^ BinaryResources.GetDouble(11) + Mzcap_MCom ^ BinaryResources.GetDouble(11)))
                    Catch ex As Exception
                        UCR_Val = BinaryResources.GetDouble(88)
                    End Try
                    UCR_P_o_Mcom = Math.Max(UCR_P_o_Mcom, UCR_Val)
                    ' Without TrueStressCheck, repeated calls over the same results keep the worst
                    ' StressCheck seen across all calls.
                    If TrueStressCheck Then
                        results(i).StressCheck = UCR_P_o_Mcom
                    Else
                        results(i).StressCheck = Math.Max(UCR_P_o_Mcom, results(i).StressCheck)
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Module
