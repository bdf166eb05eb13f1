' Runs depth sweeps for a helical pile: one evaluates installation torque at a series of embedded
' lengths, the other evaluates axial capacities at a series of lengths and then keeps the first
' length that meets the axial demand. In each step the pile's Lfix is set before the capacity
' routine runs, so the calculation sees the new length. For the capacity sweep, the pile's section
' list is also rebuilt by TrimPileToL2 or TrimPileTolInverse from a cloned snapshot. Per-length
' results are appended to result arrays grown with ReDim Preserve. A final extra evaluation is
' added when the stepped sweep stops short of its end. The shorter overload picks the sweep limit
' from the analysis settings, calls the torque sweep, and reads the required torque from its
' output.
Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Sweeps the embedded length of a helical pile from the span its helices occupy up to
        ''' LfreeMax. The results handed back are pileResults.TorqueLengths and pileResults.InstallationTorque.
        ''' </summary>
        Public Sub CalculateInstallationTorqueDepthAnalysis(ByRef F As SummaryTableBuilder.DesignSection, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef Pile As MOD_Helical.Helical_Pile, ByRef LfreeMax As Double, ByRef DeltaL As Double, ByRef UW As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByRef UseNkIgnoreShaftResistance As Boolean, ByRef D As CountryLookup.ProjectModel, ByRef FactorSet As SummaryTableBuilder.LoadCalculator)

            ' The sweep changes Lfix on oPile, a new Helical_Pile filled by CopySupport, so the
            ' caller's Pile keeps its own Lfix.
            Dim oPile As New MOD_Helical.Helical_Pile
            Pile.CopySupport(Pile, oPile, False, True)
            oPile.Redim_InputDataNstages(0, False)

            ' Upper plate index (plate count minus one), used to size H's per-plate results.
            Dim N_Plates As Integer = CountryLookup.HelicalAnchors(oPile.Index).GetNumberOfPlates - 1

            ' H is a local scratch result object; only TtorqueCalc and Ztorque are written to
            ' pileResults, so the per-length FdepthCOMP and FdepthTEN stored in H stay local.
            Dim H As New MOD_HelicalPileResults.HelicalPileResults
            H.Redim_ResultsNstages(0, False, N_Plates)
            H.IsActive(0) = True
            oPile.GeneralType = 1

            Dim LfreeInitial As Double = oPile.Lfree
            Dim L_PileTillNow As Double = 0
            Dim LfixInitial As Double = oPile.Lfix
            ' Depth range below the free length, never negative: LfreeMax 12 with Lfree 2 gives
            ' 10, and LfreeMax 1 with Lfree 2 gives 0.
            Dim LfreeMaxHere As Double = Math.Max(LfreeMax - LfreeInitial, 0)
            Dim PileLength() As Double

            ' Cleared so the ReDim Preserve calls in the loop start from empty arrays.
            H.FdepthCOMP = Nothing
            H.FdepthTEN = Nothing
            H.Zdepth = Nothing
            pileResults.Ztorque = Nothing
            Dim i As Integer
            ' L_PileTillNow becomes the length the helices occupy. With different plates it sums
            ' the spacing S of every plate after the first, skipping the first plate's S;
            ' otherwise it is one spacing times (Nhelix - 1).
            If CountryLookup.HelicalAnchors(oPile.Index).UseDifferentPlates Then
                Dim No_Plates As Integer = CountryLookup.HelicalAnchors(oPile.Index).MyPlates.Count - 1
                For i = 0 To No_Plates
                    If i > 0 Then L_PileTillNow += CountryLookup.HelicalAnchors(oPile.Index).MyPlates(i).S
                Next
            Else
                L_PileTillNow = CountryLookup.HelicalAnchors(oPile.Index).MyPlates(0).S * (CountryLookup.HelicalAnchors(oPile.Index).Nhelix - 1)
            End If
            ' The initial offset is added on top, e.g. 3 equal helices at S = 0.9 with offset 0.3
            ' give 0.9 × 2 + 0.3 = 2.1.
            L_PileTillNow += CountryLookup.HelicalAnchors(oPile.Index).InitialOffset

            ' The sweep end cannot lie below the helix span, so with a positive DeltaL the loop
            ' below runs at least once and PileLength gets assigned.
            LfreeMaxHere = Math.Max(LfreeMaxHere, L_PileTillNow)
            i = -1
            Dim L As Double = L_PileTillNow
            Dim Lmax As Double = LfreeMaxHere
            Dim dLd As Double = DeltaL
            ' Lengths run upward from the helix span in DeltaL steps; repeated floating-point
            ' addition can stop a step short of Lmax, which the block after the loop handles.
            For Lsystem As Double = L To Lmax Step dLd

                oPile.Lfix = Lsystem

                ' A failing capacity calculation is ignored; the row below is still recorded from
                ' whatever H currently holds.
                Try
                    CalculateCapacitiesForTorque(D, 0, F, CountryLookup.HelicalAnchors, D.Borings(F.BoringIndex), soilLayers, oPile, UW, H, UseNkIgnoreShaftResistance)

                Catch EX As Exception
                End Try
                ' i counts stored rows; it started at -1 so the first row lands at index 0.
                i += 1

                ReDim Preserve H.FdepthCOMP(i)
                ReDim Preserve H.FdepthTEN(i)
                ReDim Preserve PileLength(i)
                ReDim Preserve pileResults.TtorqueCalc(i)

                ' The stored length is measured from the top: free length plus embedded length.
                PileLength(i) = LfreeInitial + Lsystem
                ' The governing capacity at this length is the smallest entry of H's allowable
                ' compression array, and on the next line of its tension array.
                H.FdepthCOMP(i) = GeometryHelpers.Array_FindMin(H.PallGEO)
                H.FdepthTEN(i) = GeometryHelpers.Array_FindMin(H.PallGEOtension)
                Try
                    ' If the torque calculation throws, the element just added by ReDim Preserve
                    ' keeps its default value of 0.
                    pileResults.TtorqueCalc(i) = CalculateTorqueInstallation(0, CountryLookup.HelicalAnchors(oPile.Index), F, H.StressPoints(0), oPile, UW, H)
                Catch EX As Exception
                End Try

            Next


            ' N is the last swept row and is read before the optional extra row is appended, so
            ' Ztorque is sized to the swept rows while TtorqueCalc may hold one more.
            Dim N As Integer = PileLength.GetUpperBound(0)


            ' When the last stored length is below LfreeMaxHere, one more evaluation runs with
            ' oPile's original Lfix; it has no Try around it, so its exceptions reach the caller.
            If PileLength(N) < LfreeMaxHere Then
                oPile.Lfix = LfixInitial

                CalculateCapacitiesForTorque(D, 0, F, CountryLookup.HelicalAnchors, D.Borings(F.BoringIndex), soilLayers, oPile, UW, H, UseNkIgnoreShaftResistance)
                i += 1
                ReDim Preserve H.FdepthCOMP(i)
                ReDim Preserve H.FdepthTEN(i)
                ReDim Preserve PileLength(i)
                ReDim Preserve pileResults.TtorqueCalc(i)

                ' This extra row is stored as LfixInitial, without adding LfreeInitial.
                PileLength(i) = LfixInitial
                H.FdepthCOMP(i) = GeometryHelpers.Array_FindMin(H.PallGEO)
                H.FdepthTEN(i) = GeometryHelpers.Array_FindMin(H.PallGEOtension)
                pileResults.TtorqueCalc(i) = CalculateTorqueInstallation(0, CountryLookup.HelicalAnchors(oPile.Index), F, H.StressPoints(0), oPile, UW, H)
            End If

            ' ReDim without Preserve discards any previous Ztorque, and the loop then copies the
            ' swept lengths into it.
            ReDim pileResults.Ztorque(N)

            For i = 0 To N
                pileResults.Ztorque(i) = PileLength(i)
                pileResults.TtorqueCalc(i) = pileResults.TtorqueCalc(i)
            Next

        End Sub


        ''' <summary>
        ''' Sweeps the embedded length from 0 up to LfreeMax minus the free length and records
        ''' per-length compression and tension capacities in CriticalValues. It then leaves Pile
        ''' trimmed to the first length whose capacities cover the axial demand taken from
        ''' LoadsAtElevation.
        ''' </summary>
        Public Sub CalculateSupportCapacityDepthAnalysisNH(ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef Pile As MOD_Helical.Helical_Pile, ByRef LfreeMax As Double, ByRef DeltaL As Double, ByRef CriticalValues As MOD_HelicalPileResults.HelicalPileResults, ByRef FactorSet As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings),
            ByRef F As SummaryTableBuilder.DesignSection, ByRef LoadsAtElevation As Loads.LoadGroup, ByRef FEMdisp As Boolean, ByRef D As CountryLookup.ProjectModel, ByRef Flags As SummaryTableBuilder.LoadCalculator)

            ' Pshear runs parallel to CriticalValues.Zdepth, one entry per evaluated length.
            Dim Pshear() As Double
            ' Li is a cloned snapshot of the pile's original sections, so each trim can rebuild
            ' Pile.Li from the full list even though the trim routines clear Pile.Li first.
            Dim Li As New List(Of HelixPile.Lsection)

            ' Upper index of CriticalValues.IsActive, passed unchanged to every
            ' CalculateCapacitiesBase call.
            Dim N_Plates_Bearing_Capacity As Integer = CriticalValues.IsActive.GetUpperBound(0)
            For i = 1 To Pile.Li.Count
                Li.Add(Pile.Li(i - 1).clone)
            Next

            Dim Lfree_Helical0 As Double = Pile.Lfree
            ' Embedded range below the free length, clamped at 0 as in the torque sweep.
            Dim LfreeHere As Double = Math.Max(LfreeMax - Lfree_Helical0, 0)

            ' An array of Nothing entries sized to Pile.IsActive, used by the sweep calls; the
            ' selection calls pass CriticalValues.MyXML instead.
            Dim oSoilSpecimens(Pile.IsActive.GetUpperBound(0)) As FormulaFormatting.FractionBuilder

            ' Cleared so each ReDim Preserve below starts from an empty array.
            CriticalValues.FdepthCOMP = Nothing
            CriticalValues.FdepthCOMP_ULT = Nothing
            CriticalValues.FdepthTEN = Nothing
            CriticalValues.Zdepth = Nothing

            Dim j As Integer = -1
            Dim m As Integer
            ' With the settlement option, each length also runs settlement analysis and the P-y
            ' check, which can only lower the compression capacity; otherwise only capacities are
            ' recorded.
            If FactorSet(0).Settlement_UseForOptimization Then

                ' Lsystem steps up from 0 in DeltaL increments and is the embedded length below
                ' the free length.
                For Lsystem As Double = 0 To LfreeHere Step DeltaL

                    ' Install method 3 keeps the bottom sections and shifts them to the new
                    ' length; other methods keep the top sections and cut them at the new length.
                    If Pile.PileInstallMethod = 3 Then
                        TrimPileTolInverse(Li, Pile, Lfree_Helical0, Lsystem)
                    Else
                        TrimPileToL2(Li, Pile, Lfree_Helical0, Lsystem)
                    End If

                    ' Set after trimming, so it overrides the Lfix that TrimPileTolInverse
                    ' computes.
                    Pile.Lfix = Lsystem

                    CalculateCapacitiesBase(D, F, CountryLookup.HelicalAnchors, D.Borings(F.BoringIndex), soilLayers, oSoilSpecimens, Pile, CriticalValues, N_Plates_Bearing_Capacity, FactorSet, FEMdisp, False, Nothing, Nothing, True)
                    j += 1

                    ReDim Preserve CriticalValues.FdepthCOMP(j)
                    ReDim Preserve CriticalValues.FdepthCOMP_ULT(j)
                    ReDim Preserve CriticalValues.FdepthTEN(j)
                    ReDim Preserve CriticalValues.FdepthTEN_ULT(j)
                    ReDim Preserve CriticalValues.Zdepth(j)
                    ReDim Preserve Pshear(j)

                    ' Zdepth is the total length from the top: free length plus Lsystem.
                    CriticalValues.Zdepth(j) = Lfree_Helical0 + Lsystem
                    CriticalValues.FdepthCOMP(j) = GeometryHelpers.Array_FindMin(CriticalValues.PallGEO)
                    CriticalValues.FdepthCOMP_ULT(j) = GeometryHelpers.Array_FindMin(CriticalValues.PultGEO)

                    'Reconsider result of uz with respect to design values(to avoid errors)
                    CriticalValues.FdepthTEN(j) = GeometryHelpers.Array_FindMin(CriticalValues.PallGEOtension)
                    CriticalValues.FdepthTEN_ULT(j) = GeometryHelpers.Array_FindMin(CriticalValues.PultGEOtension)

                    ' Settlement is evaluated on the trimmed pile. Its results are then passed on
                    ' and the stress ratios are set before the P-y check reads them.
                    PerformSettlementAnalysis(soilLayers, Pile, F, FactorSet, CriticalValues, False, D)

                    SettlementAnalysis_PassCriticalValuesToDS(CriticalValues, FactorSet)
                    SetStressRatios_PYresponseList(F, CriticalValues, LoadsAtElevation)

                    Dim DesignResult_P_cr As Double = 0
                    ' When the P-y check returns True, compression capacity becomes the lower of
                    ' the two values, e.g. 250 and 180 give 180.
                    If PYresponseList_CriticalPallGEO(F, DesignResult_P_cr, CriticalValues, LoadsAtElevation) Then CriticalValues.FdepthCOMP(j) = Math.Min(CriticalValues.FdepthCOMP(j), DesignResult_P_cr)
                    ' Pile.PileWeight at this length is kept per length as the pile-weight allowance used
                    ' in selection.
                    Pshear(j) = Pile.PileWeight
                Next

                ' m is the last swept index and is read before the extra row below, so the
                ' selection loops cover indices 0 to m.
                m = CriticalValues.Zdepth.GetUpperBound(0)

                'WARNING
                If CriticalValues.Zdepth(m) < Lfree_Helical0 + LfreeHere Then


                    ' Runs when stepping stopped short of the full range: LfreeHere 10 with DeltaL
                    ' 3 sweeps 0, 3, 6 and 9, and this block adds the row at 10.
                    If Pile.PileInstallMethod = 3 Then
                        TrimPileTolInverse(Li, Pile, Lfree_Helical0, LfreeHere)
                    Else
                        TrimPileToL2(Li, Pile, Lfree_Helical0, LfreeHere)
                    End If

                    Pile.Lfix = LfreeHere

                    CalculateCapacitiesBase(D, F, CountryLookup.HelicalAnchors, D.Borings(F.BoringIndex), soilLayers, oSoilSpecimens, Pile, CriticalValues, N_Plates_Bearing_Capacity, FactorSet, FEMdisp, False, Nothing, Nothing, True)

                    PerformSettlementAnalysis(soilLayers, Pile, F, FactorSet, CriticalValues, False, D)

                    SettlementAnalysis_PassCriticalValuesToDS(CriticalValues, FactorSet)
                    SetStressRatios_PYresponseList(F, CriticalValues, LoadsAtElevation)

                    j += 1
                    ReDim Preserve CriticalValues.FdepthCOMP(j)
                    ReDim Preserve CriticalValues.FdepthCOMP_ULT(j)
                    ReDim Preserve CriticalValues.FdepthTEN(j)
                    ReDim Preserve CriticalValues.FdepthTEN_ULT(j)
                    ReDim Preserve CriticalValues.Zdepth(j)
                    ReDim Preserve Pshear(j)

                    CriticalValues.Zdepth(j) = LfreeHere + Lfree_Helical0
                    CriticalValues.FdepthCOMP(j) = GeometryHelpers.Array_FindMin(CriticalValues.PallGEO)
                    CriticalValues.FdepthCOMP_ULT(j) = GeometryHelpers.Array_FindMin(CriticalValues.PultGEO)
                    'Reconsider result of uz with respect to design values(to avoid errors)
                    CriticalValues.FdepthTEN(j) = GeometryHelpers.Array_FindMin(CriticalValues.PallGEOtension)
                    CriticalValues.FdepthTEN_ULT(j) = GeometryHelpers.Array_FindMin(CriticalValues.PultGEOtension)

                    Dim DesignResult_P_cr As Double = 0
                    If PYresponseList_CriticalPallGEO(F, DesignResult_P_cr, CriticalValues, LoadsAtElevation) Then CriticalValues.FdepthCOMP(j) = Math.Min(CriticalValues.FdepthCOMP(j), DesignResult_P_cr)
                    Pshear(j) = Pile.PileWeight
                End If


            Else

                ' Same sweep without settlement or the P-y adjustment, so compression capacity is
                ' just the minimum geotechnical value.
                For Lsystem As Double = 0 To LfreeHere Step DeltaL

                    If Pile.PileInstallMethod = 3 Then
                        TrimPileTolInverse(Li, Pile, Lfree_Helical0, Lsystem)
                    Else
                        TrimPileToL2(Li, Pile, Lfree_Helical0, Lsystem)
                    End If

                    Pile.Lfix = Lsystem

                    CalculateCapacitiesBase(D, F, CountryLookup.HelicalAnchors, D.Borings(F.BoringIndex), soilLayers, oSoilSpecimens, Pile, CriticalValues, N_Plates_Bearing_Capacity, FactorSet, FEMdisp, False, Nothing, Nothing, True)

                    j += 1
                    ReDim Preserve CriticalValues.FdepthCOMP(j)
                    ReDim Preserve CriticalValues.FdepthCOMP_ULT(j)
                    ReDim Preserve CriticalValues.FdepthTEN(j)
                    ReDim Preserve CriticalValues.FdepthTEN_ULT(j)
                    ReDim Preserve CriticalValues.Zdepth(j)
                    ReDim Preserve Pshear(j)

                    CriticalValues.Zdepth(j) = Lfree_Helical0 + Lsystem
                    CriticalValues.FdepthCOMP(j) = GeometryHelpers.Array_FindMin(CriticalValues.PallGEO)
                    CriticalValues.FdepthCOMP_ULT(j) = GeometryHelpers.Array_FindMin(CriticalValues.PultGEO)
                    'Reconsider result of uz with respect to design values(to avoid errors)
                    CriticalValues.FdepthTEN(j) = GeometryHelpers.Array_FindMin(CriticalValues.PallGEOtension)
                    CriticalValues.FdepthTEN_ULT(j) = GeometryHelpers.Array_FindMin(CriticalValues.PultGEOtension)
                    Pshear(j) = Pile.PileWeight
                Next

                ' As above, m excludes the extra row that may be added below.
                m = CriticalValues.Zdepth.GetUpperBound(0)

                'WARNING
                'Criterion for warning analysis

                If CriticalValues.Zdepth(m) < Lfree_Helical0 + LfreeHere Then


                    ' Extra evaluation at exactly LfreeHere, as in the settlement branch but
                    ' without settlement.
                    If Pile.PileInstallMethod = 3 Then
                        TrimPileTolInverse(Li, Pile, Lfree_Helical0, LfreeHere)
                    Else
                        TrimPileToL2(Li, Pile, Lfree_Helical0, LfreeHere)
                    End If

                    Pile.Lfix = LfreeHere

                    CalculateCapacitiesBase(D, F, CountryLookup.HelicalAnchors, D.Borings(F.BoringIndex), soilLayers, oSoilSpecimens, Pile, CriticalValues, N_Plates_Bearing_Capacity, FactorSet, FEMdisp, False, Nothing, Nothing, True)

                    j += 1
                    ReDim Preserve CriticalValues.FdepthCOMP(j)
                    ReDim Preserve CriticalValues.FdepthCOMP_ULT(j)
                    ReDim Preserve CriticalValues.FdepthTEN(j)
                    ReDim Preserve CriticalValues.FdepthTEN_ULT(j)
                    ReDim Preserve CriticalValues.Zdepth(j)
                    ReDim Preserve Pshear(j)

                    CriticalValues.Zdepth(j) = LfreeHere + Lfree_Helical0
                    CriticalValues.FdepthCOMP(j) = GeometryHelpers.Array_FindMin(CriticalValues.PallGEO)
                    CriticalValues.FdepthCOMP_ULT(j) = GeometryHelpers.Array_FindMin(CriticalValues.PultGEO)
                    'Reconsider result of uz with respect to design values(to avoid errors)
                    CriticalValues.FdepthTEN(j) = GeometryHelpers.Array_FindMin(CriticalValues.PallGEOtension)
                    CriticalValues.FdepthTEN_ULT(j) = GeometryHelpers.Array_FindMin(CriticalValues.PultGEOtension)
                    Pshear(j) = Pile.PileWeight
                End If


            End If


            ' Compression demand is the largest AxialPrimary load; tension demand is the smallest
            ' AxialSecondary load, where a negative value means uplift.
            Dim maxGEO As Double = GeometryHelpers.Array_FindMax(LoadsAtElevation.AxialPrimary)
            Dim minGEO As Double = GeometryHelpers.Array_FindMin(LoadsAtElevation.AxialSecondary)


            ' The trapezoidal-load step receives the raw extremes, before the sign clamps below.
            AddTrapezoidalAxialLoadsToRequiredAxial(-1, F, Flags, maxGEO, minGEO)


            ' A negative compression demand counts as none.
            If maxGEO < 0 Then maxGEO = 0

            ' Tension demand is the magnitude of a negative load and 0 for a positive one: -40
            ' gives 40, and 15 gives 0.
            If minGEO > 0 Then
                minGEO = 0
            Else
                minGEO = Math.Abs(minGEO)
            End If

            ' With pile weight included, the weight adds to compression demand and offsets tension
            ' demand. For example, maxGEO 100, minGEO 40 and weight 5 require FdepthCOMP ≥ 105 and
            ' FdepthTEN ≥ 35.
            If FactorSet(0).IncludePileWeight <> 0 Then

                For j = 0 To m

                    ' Lengths are tried shortest first, so the first one that passes both checks
                    ' and the tension recheck is the one kept.
                    If (CriticalValues.FdepthCOMP(j) >= maxGEO + Pshear(j)) And
                        (CriticalValues.FdepthTEN(j) >= minGEO - Pshear(j)) Then

                        ' Here Lfix is set before trimming, so for install method 3 the Lfix
                        ' computed by TrimPileTolInverse is the value that remains.
                        Pile.Lfix = CriticalValues.Zdepth(j) - Lfree_Helical0


                        If Pile.PileInstallMethod = 3 Then
                            TrimPileTolInverse(Li, Pile, Lfree_Helical0, CriticalValues.Zdepth(j) - Lfree_Helical0)
                        Else
                            TrimPileToL2(Li, Pile, Lfree_Helical0, CriticalValues.Zdepth(j) - Lfree_Helical0)
                        End If

                        ' Capacities are recomputed at the chosen length so that CriticalValues
                        ' and Pile describe it, not the last swept length.
                        CalculateCapacitiesBase(D, F, CountryLookup.HelicalAnchors, D.Borings(F.BoringIndex), soilLayers, CriticalValues.MyXML, Pile, CriticalValues, N_Plates_Bearing_Capacity, FactorSet, FEMdisp, False, Nothing, Nothing, True)
                        ' The search stops only if the recomputed minimum tension capacity is
                        ' positive. Otherwise it moves on, and if nothing qualifies, Pile keeps
                        ' the state of the last sweep evaluation.
                        If GeometryHelpers.Array_FindMin(CriticalValues.PallGEOtension) > 0 Then Exit For
                    End If
                Next
            Else

                ' Same selection without the pile-weight allowance.
                For j = 0 To m

                    If (CriticalValues.FdepthCOMP(j) >= maxGEO) And
                        (CriticalValues.FdepthTEN(j) >= minGEO) Then

                        Pile.Lfix = CriticalValues.Zdepth(j) - Lfree_Helical0
                        If Pile.PileInstallMethod = 3 Then
                            TrimPileTolInverse(Li, Pile, Lfree_Helical0, CriticalValues.Zdepth(j) - Lfree_Helical0)
                        Else
                            TrimPileToL2(Li, Pile, Lfree_Helical0, CriticalValues.Zdepth(j) - Lfree_Helical0)
                        End If

                        CalculateCapacitiesBase(D, F, CountryLookup.HelicalAnchors, D.Borings(F.BoringIndex), soilLayers, CriticalValues.MyXML, Pile, CriticalValues, N_Plates_Bearing_Capacity, FactorSet, FEMdisp, False, Nothing, Nothing, True)
                        If GeometryHelpers.Array_FindMin(CriticalValues.PallGEOtension) > 0 Then Exit For
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds PileActual.Li keeping the top sections: each section whose UpperBound is at
        ''' most Lfree + Lfix is kept whole, and the first one past that depth is replaced by a copy
        ''' ending exactly there. Lfree and Lfix are Single, so Double arguments are narrowed.
        ''' </summary>
        Public Sub TrimPileToL2(ByRef L As List(Of HelixPile.Lsection), ByRef PileActual As MOD_Helical.Helical_Pile, ByVal Lfree As Single, ByVal Lfix As Single)


            ' Clearing first means an empty L leaves PileActual with no sections.
            PileActual.Li.Clear()


            For i = 1 To L.Count

                ' The last section is always rebuilt to end at Lfree + Lfix, so a shorter pile is
                ' extended: sections 0-3, 3-7 and 7-12 with a target of 14 give 0-3, 3-7 and 7-14.
                If i = L.Count AndAlso L(i - 1).UpperBound <= Lfree + Lfix Then

                    Dim L0 As New HelixPile.Lsection(2, 0)

                    L0.LowerBound = L(i - 1).LowerBound
                    L0.Increment = Lfree + Lfix - L(i - 1).LowerBound
                    L0.UpperBound = Lfree + Lfix

                    ' The new section takes over the source's NonHelicalIndex, IsTampered and
                    ' PreviousSection.
                    L0.NonHelicalIndex = L(i - 1).NonHelicalIndex
                    L0.IsTampered = L(i - 1).IsTampered
                    L0.PreviousSection = L(i - 1).PreviousSection

                    PileActual.Li.Add(L0)

                    Exit For

                ElseIf L(i - 1).UpperBound <= Lfree + Lfix Then

                    'Add the next layer always.
                    PileActual.Li.Add(L(i - 1))

                Else

                    ' The first section crossing the target is cut: the same sections with Lfree 2
                    ' and Lfix 6 give 0-3, 3-7 and 7-8, with increment 1.
                    Dim L0 As New HelixPile.Lsection(2, 0)

                    L0.LowerBound = L(i - 1).LowerBound
                    L0.Increment = Lfree + Lfix - L(i - 1).LowerBound
                    L0.UpperBound = Lfree + Lfix

                    L0.NonHelicalIndex = L(i - 1).NonHelicalIndex
                    L0.IsTampered = L(i - 1).IsTampered
                    L0.PreviousSection = L(i - 1).PreviousSection

                    PileActual.Li.Add(L0)

                    Exit For

                End If

            Next

        End Sub

        ''' <summary>
        ''' Keeps the bottom of the pile by shifting the section list so its last section ends at
        ''' Lfree + Lfix. Sections pushed to or above zero are then reshaped, and PileActual.Lfix
        ''' and Li are set from the result.
        ''' </summary>
        Public Sub TrimPileTolInverse(ByRef L As List(Of HelixPile.Lsection), ByRef PileActual As MOD_Helical.Helical_Pile, ByVal Lfree As Single, ByVal Lfix As Single)

            PileActual.Li.Clear()

            Dim N As Integer = L.Count

            Dim L0 As New List(Of HelixPile.Lsection)

            ' Clones are shifted, so the caller's L is left unchanged; Lsystem0 is the summed
            ' length of all sections.
            Dim Lsystem0 As Double = 0
            For Each L1 In L
                L0.Add(L1.clone)
                Lsystem0 += L1.Increment
            Next

            ' Lfix0 is the shift: sections 0-4 and 4-10 with Lfree 1 and Lfix 5 give 6 - 10 = -4,
            ' moving them to -4..0 and 0..6.
            Dim Lfix0 As Double = Lfree + Lfix - Lsystem0

            For Each L1 In L0
                L1.UpperBound += Lfix0
                L1.LowerBound += Lfix0
            Next


            Dim N0 As Integer = L0.Count - 1
            ' A section lying wholly at or above zero is replaced by one spanning 0 to Lfree, and
            ' the sections after it are restacked starting from its upper bound.
            For i = 0 To N0
                If L0(i).LowerBound < 0 And L0(i).UpperBound <= 0 Then
                    L0(i).Increment = Lfree
                    L0(i).LowerBound = 0
                    L0(i).UpperBound = Lfree

                    If i < N Then
                        For j = i + 1 To N0
                            L0(j).LowerBound = L0(j - 1).UpperBound
                            L0(j).UpperBound += L0(j).Increment
                        Next
                    End If


                End If

            Next


            ' Any section still having a negative LowerBound is clipped at 0 and its increment
            ' recomputed: -2..3 becomes 0..3, with increment 3.
            For i = L0.Count - 1 To 0 Step -1
                If L0(i).LowerBound < 0 Then
                    L0(i).LowerBound = 0
                    L0(i).Increment = L0(i).UpperBound - L0(i).LowerBound
                End If
            Next

            ' After a positive shift, the first section is stretched to start at 0: a total of 10
            ' with a target of 12 moves 0-4 to 2-6, which then becomes 0-6.
            If L0(0).LowerBound > 0 Then
                L0(0).LowerBound = 0
                L0(0).Increment = L0(0).UpperBound
            End If

            ' Lfix is read back from the last section's end; L must hold at least one section for
            ' the indexing above.
            PileActual.Lfix = L0(N0).UpperBound - Lfree
            PileActual.Li.AddRange(L0)
        End Sub
    End Class
End Module
Partial Friend Module PileAnalysisModule4
    Partial Public Class PileAnalyzer
        ' The installation torque over the settings' depth range, as PileAnalysisCalculator holds it
        Sub CalculateInstallationTorqueDepthAnalysis(ByRef DS As SummaryTableBuilder.DesignSection, ByVal tempsoils As List(Of EarthPressure.SoilLayer2), ByRef SP As MOD_Helical.Helical_Pile,
                                                     ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef RES As MOD_HelicalPileResults.HelicalPileResults,
                                                     ByRef OptionLimitSVEtoTopOfPile As Boolean, ByRef P3 As CountryLookup.ProjectModel, ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator)
            Dim lastDepth As Double
            Dim torqueAtDepth As Double
            ' Any runtime error jumps to errHandler, which ends the sub, so TorqueIsCalculated
            ' stays False from the next line.
            On Error GoTo errHandler
            RES.TorqueIsCalculated = False
            Dim DSTEP As Double = HA.DeltaDepth
            Dim depMAX As Double
            ' Sweep limit: the settings' MaxDepth with depth analysis, otherwise the pile's
            ' current total length.
            If HA.PerformDepthAnalysis Then
                depMAX = HA.MaxDepth
            Else
                depMAX = SP.Lfix + SP.Lfree
            End If
            ' The ten arguments select the sweep overload above, which fills RES.Ztorque and
            ' RES.TtorqueCalc.
            Call CalculateInstallationTorqueDepthAnalysis(DS, tempsoils, SP, depMAX, DSTEP, HA, RES, OptionLimitSVEtoTopOfPile, P3, MyTrapLoads)
            RES.TorqueRequired = 0
            If HA.PerformDepthAnalysis Then
                ' With depth analysis, the required torque is looked up at the pile's current
                ' total length; if Find_VALatX returns False, it stays 0.
                lastDepth = SP.Lfree + SP.Lfix
                If Find_VALatX(RES.Ztorque, RES.TtorqueCalc, lastDepth, torqueAtDepth, 0) Then
                    RES.TorqueRequired = torqueAtDepth
                End If
            Else
                Dim imx As Integer
                ' Without depth analysis, the last TtorqueCalc entry is taken, which is the one
                ' computed last in the sweep.
                imx = RES.TtorqueCalc.GetUpperBound(0)
                RES.TorqueRequired = RES.TtorqueCalc(imx)
            End If
            RES.TorqueIsCalculated = True
            ' A zero or negative torque counts as not calculated.
            If RES.TorqueRequired <= 0 Then RES.TorqueIsCalculated = False
            Exit Sub
errHandler:
        End Sub

    End Class
End Module
