' Sets the partial load factors of one SoilCodeCase for one of 27 consecutive combination numbers.
' Every value is read from BinaryResources by index; none is written as a literal. The combination
' is picked by subtracting a resource base from i. Many cases first call
' SetAASHTO_PermanentFactorsToValueASCE and/or SetAASHTO_TransientLoads, then overwrite chosen
' factors one by one, so the later per-factor calls are the ones that stick. After the case, the
' hydraulic factors are set for every input, with a further override when IsService is true;
' Round, imported from System.Math, trims the resistance factor in the cases that set it.
Imports System.Math

Partial Module SoilCodeDefaults


    ''' <summary>
    ''' Both SoilCodeCase and i are passed ByRef, but i is only read. Changes to SoilCodeCase's
    ''' members go through the With block to the caller's variable. Any factor the chosen case does
    ''' not touch keeps the value it had on entry, so what the caller passes in decides those
    ''' members.
    ''' </summary>
    Sub SetASCE7_SpecificCaseFactors(ByRef SoilCodeCase As SoilCodeCase, ByRef i As Integer, ByVal DSTAB As Boolean)
        With SoilCodeCase
            ' i is offset by the integer at resource index 80. So i equal to that base selects
            ' Case 0, and base plus 26 selects Case 26. Any other difference matches no Case, and
            ' then only the hydraulic factors after End Select are written.
            Select Case i - BinaryResources.GetInt(80)
                ' Sets the wind, other and snow factors and the earth-pressure and dead-load pairs
                ' directly, without calling either helper. HasFloodFactor and the flood factors
                ' are left as they were on entry.
                Case 0
                    ' WL and WS get index 8 on both sides in this case. Case 1 keeps the second
                    ' value but moves the first one to the resource at CodeSeventeen.
                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    ' Cases 0 and 7 are the only ones that give FS_Other index 82 as its first
                    ' value. Elsewhere it is 8, 9 or 2, or FS_Other is not touched at all (Cases
                    ' 1, 4 and 5).
                    .FS_Other.SetValues(BinaryResources.GetDouble(82), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(5), BinaryResources.GetDouble(8))
                    ' FS_EH gets the pair at indices 230 and 247 in every case from 0 to 8 and in
                    ' Case 26. Cases 9 to 25 never call FS_EH.SetValues; some of them change only
                    ' its ValMin.
                    .FS_EH.SetValues(BinaryResources.GetDouble(230), BinaryResources.GetDouble(247))
                    ' The dead load's first value comes from the resource at ExcavateSlopeCode in
                    ' Cases 0, 1, 2, 4, 6, 8 and 26. In Cases 3, 5 and 7 it comes from index 247,
                    ' so both sides read the same resource there.
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247))
                    ' The water factors are written only when DSTAB is true. With DSTAB false,
                    ' F_WaterDR, F_WaterRES and FS_WA keep their earlier values; in Cases 2 to 5,
                    ' FS_WA instead keeps the copy taken from the dead load. The same block
                    ' appears in Cases 0 to 8 and in 26, each time setting all three from index 9.
                    If DSTAB Then
                        .F_WaterDR = BinaryResources.GetDouble(9)
                        .F_WaterRES = BinaryResources.GetDouble(9)
                        .FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                    End If

                ' Differs from Case 0 in three ways: the first WL and WS values come from
                ' CodeSeventeen, snow's first value uses index 9 instead of 5, and FS_Other is not
                ' set, so it keeps its entry value.
                Case 1
                    .FS_WL.SetValues(BinaryResources.GetDouble(CodeSeventeen), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(CodeSeventeen), BinaryResources.GetDouble(8))
                    .FS_EH.SetValues(BinaryResources.GetDouble(230), BinaryResources.GetDouble(247))
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    If DSTAB Then
                        .F_WaterDR = BinaryResources.GetDouble(9)
                        .F_WaterRES = BinaryResources.GetDouble(9)
                        .FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                    End If

                ' Starts by passing four resource values to SetAASHTO_PermanentFactorsToValueASCE.
                ' The individual overrides below are applied after it, so they win over anything
                ' the helper wrote to the same members.
                Case 2

                    Call SetAASHTO_PermanentFactorsToValueASCE(SoilCodeCase, BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247), BinaryResources.GetDouble(247), BinaryResources.GetDouble(230))
                    ' FS_WA copies FS_DeadLoad.ValMax as the helper left it. This read comes
                    ' before FS_DeadLoad is set again further down; moving it after that call
                    ' would make FS_WA follow the later dead-load value instead. When DSTAB is
                    ' true, the DSTAB block replaces this copy.
                    .FS_WA.SetValues(.FS_DeadLoad.ValMax, BinaryResources.GetDouble(9))
                    .FS_WL.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(5), BinaryResources.GetDouble(8))
                    .FS_EH.SetValues(BinaryResources.GetDouble(230), BinaryResources.GetDouble(247))
                    ' Rewrites the dead-load pair after the helper has already run, so the final
                    ' dead load is this pair whatever the helper stored.
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247))

                    ' With DSTAB true, FS_WA is reset to index 9 on both sides, discarding the
                    ' dead-load copy made above.
                    If DSTAB Then
                        .F_WaterDR = BinaryResources.GetDouble(9)
                        .F_WaterRES = BinaryResources.GetDouble(9)
                        .FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                    End If

                    ' HasFloodFactor becomes true when the integer at resource index 0 is nonzero.
                    ' Cases 2 to 5 and 9 to 25 set it this way; Cases 0, 1, 6, 7, 8 and 26 leave
                    ' it as it was.
                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    ' The coastal flood first value comes from BearingFactorCode in Cases 2 to 5.
                    ' In Cases 9 to 25 it is index 8, except in Cases 17, 19 and 21, which use
                    ' index 83 together with index 234 for the non-coastal factor.
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(BearingFactorCode), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))


                ' Matches Case 2 except in three places: the helper's first argument and the dead
                ' load use index 247 instead of ExcavateSlopeCode, and snow's first value is index
                ' 9 instead of 5.
                Case 3

                    Call SetAASHTO_PermanentFactorsToValueASCE(SoilCodeCase, BinaryResources.GetDouble(247), BinaryResources.GetDouble(247), BinaryResources.GetDouble(247), BinaryResources.GetDouble(230))
                    ' Same copy as in Case 2. Here the helper received index 247 as its first
                    ' argument, and the dead load is later set to 247 on both sides.
                    .FS_WA.SetValues(.FS_DeadLoad.ValMax, BinaryResources.GetDouble(9))
                    .FS_WL.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_EH.SetValues(BinaryResources.GetDouble(230), BinaryResources.GetDouble(247))
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(247), BinaryResources.GetDouble(247))

                    If DSTAB Then
                        .F_WaterDR = BinaryResources.GetDouble(9)
                        .F_WaterRES = BinaryResources.GetDouble(9)
                        .FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                    End If


                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(BearingFactorCode), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                ' Same helper call and FS_WA copy as Case 2. The flood factors are set before the
                ' variable loads, and FS_Other is not set, so it keeps its entry value.
                Case 4

                    Call SetAASHTO_PermanentFactorsToValueASCE(SoilCodeCase, BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247), BinaryResources.GetDouble(247), BinaryResources.GetDouble(230))
                    .FS_WA.SetValues(.FS_DeadLoad.ValMax, BinaryResources.GetDouble(9))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(BearingFactorCode), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                    .FS_WL.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(5), BinaryResources.GetDouble(8))


                    .FS_EH.SetValues(BinaryResources.GetDouble(230), BinaryResources.GetDouble(247))
                    ' As in Case 2, the dead load is rewritten only after FS_WA has copied its
                    ' ValMax.
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247))

                    If DSTAB Then
                        .F_WaterDR = BinaryResources.GetDouble(9)
                        .F_WaterRES = BinaryResources.GetDouble(9)
                        .FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                    End If

                ' Same as Case 4, except that index 247 replaces ExcavateSlopeCode in both the
                ' helper's first argument and the dead-load pair.
                Case 5
                    Call SetAASHTO_PermanentFactorsToValueASCE(SoilCodeCase, BinaryResources.GetDouble(247), BinaryResources.GetDouble(247), BinaryResources.GetDouble(247), BinaryResources.GetDouble(230))
                    .FS_WA.SetValues(.FS_DeadLoad.ValMax, BinaryResources.GetDouble(9))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(BearingFactorCode), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                    .FS_WL.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(5), BinaryResources.GetDouble(8))

                    .FS_EH.SetValues(BinaryResources.GetDouble(230), BinaryResources.GetDouble(247))
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(247), BinaryResources.GetDouble(247))

                    If DSTAB Then
                        .F_WaterDR = BinaryResources.GetDouble(9)
                        .F_WaterRES = BinaryResources.GetDouble(9)
                        .FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                    End If

                ' Cases 6 and 7 also call the permanent helper but do not copy the dead load into
                ' FS_WA, so without DSTAB FS_WA keeps its entry value. They are the only cases
                ' from 0 to 8 that set FS_EQ and F_EQ.
                Case 6
                    Call SetAASHTO_PermanentFactorsToValueASCE(SoilCodeCase, BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247), BinaryResources.GetDouble(247), BinaryResources.GetDouble(230))

                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    ' Snow's first value is index 286 in Cases 6, 8 and 26, and only there.
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(286), BinaryResources.GetDouble(8))
                    .FS_EH.SetValues(BinaryResources.GetDouble(230), BinaryResources.GetDouble(247))
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247))

                    ' FS_EQ's first value and the single F_EQ factor both come from index 9 here
                    ' and in Case 7. Cases 23 to 25 instead derive F_EQ from FS_EQ.ValMax.
                    .FS_EQ.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .F_EQ = BinaryResources.GetDouble(9)

                    If DSTAB Then
                        .F_WaterDR = BinaryResources.GetDouble(9)
                        .F_WaterRES = BinaryResources.GetDouble(9)
                        .FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                    End If

                ' Differs from Case 6 in FS_Other (index 82), snow (index 5) and the dead load
                ' (247 on both sides). The helper still receives the ExcavateSlopeCode value as
                ' its first argument.
                Case 7
                    Call SetAASHTO_PermanentFactorsToValueASCE(SoilCodeCase, BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247), BinaryResources.GetDouble(247), BinaryResources.GetDouble(230))

                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(82), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(5), BinaryResources.GetDouble(8))
                    .FS_EH.SetValues(BinaryResources.GetDouble(230), BinaryResources.GetDouble(247))
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(247), BinaryResources.GetDouble(247))

                    .FS_EQ.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .F_EQ = BinaryResources.GetDouble(9)

                    If DSTAB Then
                        .F_WaterDR = BinaryResources.GetDouble(9)
                        .F_WaterRES = BinaryResources.GetDouble(9)
                        .FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                    End If

                ' Case 8 and Case 26 are the only cases that call both helpers, permanent first
                ' and transient second. The explicit settings after them then override any of
                ' these members the helpers wrote.
                Case 8
                    Call SetAASHTO_PermanentFactorsToValueASCE(SoilCodeCase, BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247), BinaryResources.GetDouble(247), BinaryResources.GetDouble(230))
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(CodeSeventeen), BinaryResources.GetDouble(8))

                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(286), BinaryResources.GetDouble(8))
                    ' FS_CT and FS_CV take index 9 here and in Case 26. Cases 9 to 25 set both of
                    ' them to index 8 on both sides.
                    .FS_CT.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_EH.SetValues(BinaryResources.GetDouble(230), BinaryResources.GetDouble(247))
                    ' FS_DriveActive is a single number, set only in Cases 8 and 26, from the same
                    ' resource as FS_EH's first value.
                    .FS_DriveActive = BinaryResources.GetDouble(230)

                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247))

                    If DSTAB Then
                        .F_WaterDR = BinaryResources.GetDouble(9)
                        .F_WaterRES = BinaryResources.GetDouble(9)
                        .FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                    End If

                ' Cases 9 to 25 call only the transient helper, never the permanent one, and none
                ' of them has a DSTAB branch. So the dead load, earth pressure and water factors
                ' keep their entry values unless a case sets them explicitly; Cases 20, 21, 22 and
                ' 25 do this for the dead load and FS_EV.
                Case 9

                    ' The transient helper's first argument varies across Cases 9 to 25, using
                    ' index 8, 9, 2 or 234. The second argument is index 8 in every one of them.
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    ' FS_SNOW is set twice in this case with the same pair, so the final snow
                    ' factor is that pair.
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    ' Even though flood factors are written here, whether they apply is left to
                    ' HasFloodFactor, which is read from the same integer resource in every case
                    ' that sets it.
                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    ' F_RES is the resource at index 952, rounded to the number of decimal places
                    ' held at integer index 2. Math.Round(Double, Integer) rounds midpoints to
                    ' even, so with two digits 1.125 becomes 1.12, not 1.13. It throws
                    ' ArgumentOutOfRangeException if the digit count is outside 0 to 15.
                    .F_RES = Round(BinaryResources.GetDouble(952), BinaryResources.GetInt(2))
                    ' Only FS_EH's minimum side moves to F_RES; its other side keeps whatever it
                    ' held on entry. F_RES must be assigned first, or the stale value would be
                    ' copied. Cases 9, 11, 13, 15, 16, 18 and 20 do this; the other cases leave
                    ' both F_RES and FS_EH unchanged.
                    .FS_EH.ValMin = .F_RES

                ' Same as Case 9, but without the resistance step, with snow set only once, and
                ' with FS_Other's first value taken from index 2.
                Case 10

                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))


                ' Cases 11 and 12 pair up the way Cases 9 and 10 do: both pass index 9 to the
                ' transient helper. Case 11 sets the resistance; Case 12 instead gives FS_Other
                ' index 2.
                Case 11
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .F_RES = Round(BinaryResources.GetDouble(952), BinaryResources.GetInt(2))
                    .FS_EH.ValMin = .F_RES

                Case 12
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                ' Passes index 2 to the transient helper and gives snow index 2 as its first
                ' value, then sets the resistance factor.
                Case 13
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))

                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .F_RES = Round(BinaryResources.GetDouble(952), BinaryResources.GetInt(2))
                    .FS_EH.ValMin = .F_RES

                ' Gives snow, WL, WS and FS_Other index 2 as their first value and leaves the
                ' resistance factor alone.
                Case 14
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                ' Uses index 234 for the transient helper and index 4204 for snow, then sets the
                ' resistance factor. Cases 18 and 19 start the same way.
                Case 15
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(234), BinaryResources.GetDouble(8))

                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(4204), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .F_RES = Round(BinaryResources.GetDouble(952), BinaryResources.GetInt(2))
                    .FS_EH.ValMin = .F_RES
                ' Cases 16 and 17 both give WL and WS index 111. Case 16 sets the resistance
                ' factor; Case 17 instead takes FS_WV from index 9 and the flood pair from indices
                ' 83 and 234.
                Case 16
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .F_RES = Round(BinaryResources.GetDouble(952), BinaryResources.GetInt(2))
                    .FS_EH.ValMin = .F_RES
                Case 17
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(83), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(234), BinaryResources.GetDouble(8))

                ' Follows the Case 15 pattern, adds WL and WS from index 3074, and sets the
                ' resistance factor.
                Case 18
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(234), BinaryResources.GetDouble(8))

                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(4204), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(3074), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(3074), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .F_RES = Round(BinaryResources.GetDouble(952), BinaryResources.GetInt(2))
                    .FS_EH.ValMin = .F_RES

                ' Same as Case 18 but without the resistance step.
                Case 19
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(234), BinaryResources.GetDouble(8))

                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(4204), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(3074), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(3074), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    ' The flood assignments run a second time in this case, and this second group
                    ' wins. So the final coastal factor comes from index 83 and the non-coastal
                    ' factor from index 234.
                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(83), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(234), BinaryResources.GetDouble(8))
                ' Cases 20 to 22 override the dead load and FS_EV with index 111 on both sides
                ' after the transient helper, and set FS_WV from index 9. Case 20 also sets the
                ' resistance factor, Case 21 uses the 83/234 flood pair, and Case 22 gives WL, WS
                ' and FS_Other index 2.
                Case 20
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(111))
                    .FS_EV.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(111))
                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .F_RES = Round(BinaryResources.GetDouble(952), BinaryResources.GetInt(2))
                    .FS_EH.ValMin = .F_RES
                Case 21
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(111))
                    .FS_EV.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(111))
                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(83), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(234), BinaryResources.GetDouble(8))
                Case 22
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(111))
                    .FS_EV.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(111))
                    .FS_EQ.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                ' Cases 23 to 25 set FS_EQ first and then copy its ValMax into F_EQ, so the single
                ' earthquake factor follows whatever SetValues stored. Case 23 uses index 2 for
                ' FS_EQ's first value.
                Case 23
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_EQ.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .F_EQ = .FS_EQ.ValMax
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                ' Passes index 234 to the transient helper, takes FS_EQ's first value from index
                ' 3394 and snow's first value from the resource at FactorDdrag, then copies
                ' FS_EQ.ValMax into F_EQ.
                Case 24
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(234), BinaryResources.GetDouble(8))
                    .FS_EQ.SetValues(BinaryResources.GetDouble(3394), BinaryResources.GetDouble(8))
                    .F_EQ = .FS_EQ.ValMax
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(FactorDdrag), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                ' Combines the earthquake value from index 2 with the dead load and FS_EV from
                ' index 111. F_EQ is copied before FS_EQ is set again below with the same pair.
                Case 25
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_EQ.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .F_EQ = .FS_EQ.ValMax
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(111))
                    .FS_EV.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(111))
                    .FS_EQ.SetValues(BinaryResources.GetDouble(2), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WV.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                    .HasFloodFactor = (BinaryResources.GetInt(0) <> 0)
                    .FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                ' Repeats Case 8 but first sets IsService from integer resource 1. This is the
                ' only case that writes IsService, so for every other i the service override after
                ' End Select depends on the value IsService had on entry.
                Case 26
                    .IsService = (BinaryResources.GetInt(1) <> 0)

                    Call SetAASHTO_PermanentFactorsToValueASCE(SoilCodeCase, BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247), BinaryResources.GetDouble(247), BinaryResources.GetDouble(230))   'create Permanent load case
                    Call SetAASHTO_TransientLoads(SoilCodeCase, BinaryResources.GetDouble(CodeSeventeen), BinaryResources.GetDouble(8))
                    .FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_Other.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    .FS_SNOW.SetValues(BinaryResources.GetDouble(286), BinaryResources.GetDouble(8))
                    .FS_CT.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_CV.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    .FS_EH.SetValues(BinaryResources.GetDouble(230), BinaryResources.GetDouble(247))
                    ' As in Case 8, the drive-active factor takes the same resource as FS_EH's
                    ' first value.
                    .FS_DriveActive = BinaryResources.GetDouble(230)
                    .FS_DeadLoad.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(247))

                    If DSTAB Then
                        .F_WaterDR = BinaryResources.GetDouble(9)
                        .F_WaterRES = BinaryResources.GetDouble(9)
                        .FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                    End If

            End Select

            ' Runs for every i, including values that match no Case: F_HYDgDST is set from index
            ' 83 and F_HYDgSTAB from index 9.
            .F_HYDgDST = BinaryResources.GetDouble(83)
            .F_HYDgSTAB = BinaryResources.GetDouble(9)
            ' When IsService is true, both hydraulic factors and F_gSTAB and F_gDSTAB are all set
            ' to index 9, overriding the lines just above. Otherwise F_gSTAB and F_gDSTAB are not
            ' written by this method at all.
            If .IsService Then
                .F_HYDgDST = BinaryResources.GetDouble(9)
                .F_HYDgSTAB = BinaryResources.GetDouble(9)
                .F_gSTAB = BinaryResources.GetDouble(9)
                .F_gDSTAB = BinaryResources.GetDouble(9)
            End If

        End With
    End Sub

End Module
