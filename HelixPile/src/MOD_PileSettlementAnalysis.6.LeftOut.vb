Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator

#Region "Actual Calculations"

        ''' <summary>
        ''' this returns the Pile object (SP) which has been trimmed to Depthmax
        ''' </summary>
        ''' <param name="DepthMax">This is the depth at which the calculation will be stopped by the program.</param>
        Public Sub CalculateSupportCapacityDepthAnalysisNH(ByRef tempSoils As List(Of EarthPressure.SoilLayer2), ByRef SP As MOD_Helical.Helical_Pile, ByRef DepthMax As Double, ByRef DSTEP As Double, ByRef RES As MOD_HelicalPileResults.HelicalPileResults, ByRef HA As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), _
   ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef MyAxLoads As Loads.LoadGroup, ByRef OptionLimitSVEtopOfPile As Boolean, ByRef P3 As CountryLookup.ProjectModel, ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator)

            Dim nmax As Integer = RES.IsActive.GetUpperBound(0)
            ' This is a snapshot of the untrimmed sections. Every trim starts from this list
            ' rather than from SP.Li, which each trim clears and rebuilds.
            Dim Litemp As New List(Of Lsection) 'save Li reference 'this allows us to recreate the pile configutarion at different depths
            For i = 1 To SP.Li.Count
                Litemp.Add(SP.Li(i - 1).clone)
            Next
            Dim TrimmingL1 As Double = SP.Lfree 'ok so L2 to Ldepth should be trimmed, we use the current top of pile as L1
            Dim TrimmingL2 As Double = SP.Lfix  'L2 to Ldepth*dstep should not be trimmed

            Dim DepthMax2 As Double
            ' Sweep depths are measured below Lfree. For example, DepthMax 12 with Lfree 2 sweeps
            ' 0 to 10. A DepthMax at or above... at or below Lfree gives 0, so only one depth is
            ' evaluated.
            DepthMax2 = Math.Max(DepthMax - TrimmingL1, 0)

            'empty existing results
            RES.FdepthCOMP = Nothing
            RES.FdepthCOMP_ULT = Nothing
            RES.FdepthTEN = Nothing
            RES.Zdepth = Nothing
            Dim MyXML(SP.IsActive.GetUpperBound(0)) As FormulaFormatting.FractionBuilder
            Dim c As Integer = -1

            Dim Pweights() As Double
            Dim maxCOMP As Double
            Dim maxTEN As Double
            Dim REQDepth As Integer

            If HA(0).Settlement_UseForOptimization Then
                'so if we want to optimize the settlement of the pile - don't just design down to Pallowable - design down to the load required to achieve the settlement.

                For k As Double = 0 To DepthMax2 Step DSTEP
                    If SP.PileInstallMethod = 2 Then
                        TrimPileTolInverse(Litemp, SP, TrimmingL1, k) 'to trim pile, just pass L2
                    Else
                        TrimPileToL2(Litemp, SP, TrimmingL1, k) 'to trim pile, just pass L2
                    End If
                    ' This is set after trimming, so it replaces the Lfix that TrimPileTolInverse
                    ' writes.
                    SP.Lfix = k

                    CalculateCapacitiesBase(P3, DS1, ModMain.HelicalAnchors, P3.Borings(DS1.BoringIndex), tempSoils, MyXML, SP, RES,
                nmax, HA, OptionLimitSVEtopOfPile, False, Nothing, Nothing)
                    c += 1

                    ' c starts at -1, so the first depth goes to index 0 and every per-depth array
                    ' grows in step with Zdepth.
                    ReDim Preserve RES.FdepthCOMP(c)
                    ReDim Preserve RES.FdepthCOMP_ULT(c)
                    ReDim Preserve RES.FdepthTEN(c)
                    ReDim Preserve RES.FdepthTEN_ULT(c)
                    ReDim Preserve RES.Zdepth(c)
                    ReDim Preserve Pweights(c)
                    RES.Zdepth(c) = TrimmingL1 + k
                    ' Each row keeps the smallest allowable capacity over all stress points, which
                    ' is the governing one at this depth.
                    RES.FdepthCOMP(c) = Array_FindMin(RES.PallGEO)
                    RES.FdepthCOMP_ULT(c) = Array_FindMin(RES.PultGEO)
                    RES.FdepthTEN(c) = Array_FindMin(RES.PallGEOtension)
                    RES.FdepthTEN_ULT(c) = Array_FindMin(RES.PultGEOtension)

                    'check settlement and PYListOptimizedCriticalPallGEO
                    PerformSettlementAnalysis(tempSoils, SP, DS1, HA, RES, False)
                    SettlementAnalysis_PassCriticalValuesToDS(RES, HA)
                    SetStressRatios_PYresponseList(DS1, RES, MyAxLoads)

                    Dim maxPallGEO As Double = 0
                    ' When the settlement check yields a governing load, compression capacity at
                    ' this depth is capped by it, so the chosen length also meets the settlement
                    ' limit.
                    If PYresponseList_CriticalPallGEO(DS1, maxPallGEO, RES, MyAxLoads) Then
                        RES.FdepthCOMP(c) = Math.Min(RES.FdepthCOMP(c), maxPallGEO)
                    End If

                    Pweights(c) = SP.PileWeight
                Next
                ' The Double step need not land exactly on DepthMax2; for example, 0 to 10 in
                ' steps of 3 stops at 9. The block below then adds one more row at the full depth.
                REQDepth = RES.Zdepth.GetUpperBound(0)


                'Trim pile to the DeptMAx2
                If RES.Zdepth(REQDepth) < TrimmingL1 + DepthMax2 Then

                    If SP.PileInstallMethod = 2 Then
                        TrimPileTolInverse(Litemp, SP, TrimmingL1, DepthMax2) 'to trim pile, just pass L2
                    Else
                        TrimPileToL2(Litemp, SP, TrimmingL1, DepthMax2) 'to trim pile, just pass L2
                    End If
                    SP.Lfix = DepthMax2

                    CalculateCapacitiesBase(P3, DS1, ModMain.HelicalAnchors, P3.Borings(DS1.BoringIndex), tempSoils, MyXML, SP, RES,
                  nmax, HA, OptionLimitSVEtopOfPile, False, Nothing, Nothing)

                    'check settlement and PYListOptimizedCriticalPallGEO
                    PerformSettlementAnalysis(tempSoils, SP, DS1, HA, RES, False)
                    SettlementAnalysis_PassCriticalValuesToDS(RES, HA)


                    SetStressRatios_PYresponseList(DS1, RES, MyAxLoads)

                    c += 1

                    ReDim Preserve RES.FdepthCOMP(c)
                    ReDim Preserve RES.FdepthCOMP_ULT(c)
                    ReDim Preserve RES.FdepthTEN(c)
                    ReDim Preserve RES.FdepthTEN_ULT(c)
                    ReDim Preserve RES.Zdepth(c)
                    ReDim Preserve Pweights(c)
                    RES.Zdepth(c) = DepthMax2 + TrimmingL1
                    RES.FdepthCOMP(c) = Array_FindMin(RES.PallGEO)
                    RES.FdepthCOMP_ULT(c) = Array_FindMin(RES.PultGEO)
                    RES.FdepthTEN(c) = Array_FindMin(RES.PallGEOtension)
                    RES.FdepthTEN_ULT(c) = Array_FindMin(RES.PultGEOtension)

                    Dim maxPallGEO As Double = 0
                    If PYresponseList_CriticalPallGEO(DS1, maxPallGEO, RES, MyAxLoads) Then
                        RES.FdepthCOMP(c) = Math.Min(RES.FdepthCOMP(c), maxPallGEO)
                    End If

                    Pweights(c) = SP.PileWeight
                End If

            Else


                For k As Double = 0 To DepthMax2 Step DSTEP
                    If SP.PileInstallMethod = 2 Then
                        TrimPileTolInverse(Litemp, SP, TrimmingL1, k) 'to trim pile, just pass L2
                    Else
                        TrimPileToL2(Litemp, SP, TrimmingL1, k) 'to trim pile, just pass L2
                    End If
                    SP.Lfix = k

                    CalculateCapacitiesBase(P3, DS1, ModMain.HelicalAnchors, P3.Borings(DS1.BoringIndex), tempSoils, MyXML, SP, RES,
                  nmax, HA, OptionLimitSVEtopOfPile, False, Nothing, Nothing)
                    c += 1

                    ReDim Preserve RES.FdepthCOMP(c)
                    ReDim Preserve RES.FdepthCOMP_ULT(c)
                    ReDim Preserve RES.FdepthTEN(c)
                    ReDim Preserve RES.FdepthTEN_ULT(c)
                    ReDim Preserve RES.Zdepth(c)
                    ReDim Preserve Pweights(c)
                    RES.Zdepth(c) = TrimmingL1 + k
                    RES.FdepthCOMP(c) = Array_FindMin(RES.PallGEO)
                    RES.FdepthCOMP_ULT(c) = Array_FindMin(RES.PultGEO)
                    RES.FdepthTEN(c) = Array_FindMin(RES.PallGEOtension)
                    RES.FdepthTEN_ULT(c) = Array_FindMin(RES.PultGEOtension)

                    Pweights(c) = SP.PileWeight
                Next

                REQDepth = RES.Zdepth.GetUpperBound(0)

                If RES.Zdepth(REQDepth) < TrimmingL1 + DepthMax2 Then

                    If SP.PileInstallMethod = 2 Then
                        TrimPileTolInverse(Litemp, SP, TrimmingL1, DepthMax2) 'to trim pile, just pass L2
                    Else
                        TrimPileToL2(Litemp, SP, TrimmingL1, DepthMax2) 'to trim pile, just pass L2
                    End If
                    SP.Lfix = DepthMax2

                    CalculateCapacitiesBase(P3, DS1, ModMain.HelicalAnchors, P3.Borings(DS1.BoringIndex), tempSoils, MyXML, SP, RES,
                  nmax, HA, OptionLimitSVEtopOfPile, False, Nothing, Nothing)


                    c += 1

                    ReDim Preserve RES.FdepthCOMP(c)
                    ReDim Preserve RES.FdepthCOMP_ULT(c)
                    ReDim Preserve RES.FdepthTEN(c)
                    ReDim Preserve RES.FdepthTEN_ULT(c)
                    ReDim Preserve RES.Zdepth(c)
                    ReDim Preserve Pweights(c)
                    RES.Zdepth(c) = DepthMax2 + TrimmingL1
                    RES.FdepthCOMP(c) = Array_FindMin(RES.PallGEO)
                    RES.FdepthCOMP_ULT(c) = Array_FindMin(RES.PultGEO)
                    RES.FdepthTEN(c) = Array_FindMin(RES.PallGEOtension)
                    RES.FdepthTEN_ULT(c) = Array_FindMin(RES.PultGEOtension)

                    Pweights(c) = SP.PileWeight
                End If
            End If

            ' Compression loads are positive and tension loads negative, so the largest
            ' compression and the most negative tension govern. Trapezoidal loads from all stages
            ' are added with the same signs.
            maxCOMP = Array_FindMax(MyAxLoads.AxialPrimary)
            maxTEN = Array_FindMin(MyAxLoads.AxialSecondary)
            AddTrapezoidalAxialLoadsToRequiredAxial(-1, DS1, MyTrapLoads, maxCOMP, maxTEN)


            If maxCOMP < 0 Then maxCOMP = 0
            ' Tension demand becomes a positive magnitude to compare with FdepthTEN; for example,
            ' -50 plus a trapezoidal -10 gives 60. A minimum that is not negative gives no tension
            ' demand.
            If maxTEN > 0 Then maxTEN = 0 Else maxTEN = Math.Abs(maxTEN)


            If HA(0).IncludePileWeight <> 0 Then
                'must be larger than maximum from axial loads BUT ALSO pile weight to be included!
                For i = 0 To REQDepth
                    ' Pile weight adds to compression demand and counts against uplift. For
                    ' example, maxCOMP 100, maxTEN 60 and a weight of 5 require 105 and 55.
                    If RES.FdepthCOMP(i) >= maxCOMP + Pweights(i) And RES.FdepthTEN(i) >= maxTEN - Pweights(i) Then


                        ' This is set before trimming, so with install method 2 the trim routine's
                        ' own Lfix replaces it.
                        SP.Lfix = RES.Zdepth(i) - TrimmingL1
                        If SP.PileInstallMethod = 2 Then
                            TrimPileTolInverse(Litemp, SP, TrimmingL1, RES.Zdepth(i) - TrimmingL1) 'to trim pile, just pass L2
                        Else
                            TrimPileToL2(Litemp, SP, TrimmingL1, RES.Zdepth(i) - TrimmingL1) 'to trim pile, just pass L2
                        End If


                        ' Re-running at the chosen depth leaves RES and SP holding that depth's
                        ' results. The sweep wrote its XML into a local array; this call writes
                        ' into RES.MyXML.
                        CalculateCapacitiesBase(P3, DS1, ModMain.HelicalAnchors, P3.Borings(DS1.BoringIndex), tempSoils, RES.MyXML, SP, RES,
                          nmax, HA, OptionLimitSVEtopOfPile, False, Nothing, Nothing)

                        ' Only positive allowable tension at every stress point ends the search.
                        ' Otherwise the loop carries on and re-trims the pile at each later
                        ' qualifying depth, so it ends at the last one. If no depth qualifies, SP
                        ' keeps the last trim from the sweep.
                        If GeometryHelpers.Array_FindMin(RES.PallGEOtension) > 0 Then
                            'so pile is always in tension and never fails thus, just expand the piel until satisfied.
                            Return
                        End If
                    End If
                Next

            Else
                For i = 0 To REQDepth
                    If RES.FdepthCOMP(i) >= maxCOMP And RES.FdepthTEN(i) >= maxTEN Then


                        SP.Lfix = RES.Zdepth(i) - TrimmingL1
                        If SP.PileInstallMethod = 2 Then
                            TrimPileTolInverse(Litemp, SP, TrimmingL1, RES.Zdepth(i) - TrimmingL1) 'to trim pile, just pass L2
                        Else
                            TrimPileToL2(Litemp, SP, TrimmingL1, RES.Zdepth(i) - TrimmingL1) 'to trim pile, just pass L2
                        End If


                        CalculateCapacitiesBase(P3, DS1, ModMain.HelicalAnchors, P3.Borings(DS1.BoringIndex), tempSoils, RES.MyXML, SP, RES,
                          nmax, HA, OptionLimitSVEtopOfPile, False, Nothing, Nothing)
                        If GeometryHelpers.Array_FindMin(RES.PallGEOtension) > 0 Then

                            'so pile is always in tension and never fails thus, just expand the piel until satisfied.
                            Exit For
                        End If
                    End If
                Next
            End If


        End Sub

#End Region

#Region "Pile Optimization Functions"

        ''' <summary>
        ''' Rebuilds pile.Li so the pile ends at L1+L2. Sections ending at or before that point are
        ''' kept, the first one past it is cut there, and a last section ending short of it is
        ''' stretched to it. For example, sections ending at 2, 4 and 9 with L1+L2 = 5 give 0-2,
        ''' 2-4, 4-5; with L1+L2 = 12 the last becomes 4-12. L1 and L2 arrive as Single, so the new
        ''' ends carry single precision.
        ''' </summary>
        Public Sub TrimPileToL2(ByRef originalLi As List(Of Lsection), ByRef pile As MOD_Helical.Helical_Pile, ByVal L1 As Single, ByVal L2 As Single)

            'pile is the pile which we are trimming.

            'original Li is the (2,2,5) etc number of each section.

            'length L2 from top of pile is going to be fixed head - 
            'length from L2 to Ltotal is variable in length to create the optimum pile
            'L1 is the Lfree - sometimes small pile, thus, L1+L2 occurs at a point above original pile toe.

            pile.Li.Clear()
            Dim N As Integer = originalLi.Count

            For i = 1 To N

                ' This branch is reached only by the last section when it ends at or before L1+L2,
                ' and that section is rebuilt to end exactly there.
                If i = originalLi.Count AndAlso originalLi(i - 1).UpperBound <= L1 + L2 Then
                    'adjust bottom section length to L1+Ldepth value
                    Dim lnew As New Lsection(3, 0)
                    lnew.LowerBound = originalLi(i - 1).LowerBound
                    lnew.Increment = L1 + L2 - originalLi(i - 1).LowerBound
                    lnew.UpperBound = L1 + L2
                    lnew.NonHelicalIndex = originalLi(i - 1).NonHelicalIndex
                    lnew.IsTampered = originalLi(i - 1).IsTampered
                    lnew.PreviousSection = originalLi(i - 1).PreviousSection

                    pile.Li.Add(lnew)

                    Return  'we have added the last section to pile - so we can exit the routine
                ElseIf originalLi(i - 1).UpperBound <= L1 + L2 Then
                    'add all other sections
                    pile.Li.Add(originalLi(i - 1))
                Else
                    'we have just cut off the pile - so add one last section for toe of pile
                    Dim lnew As New Lsection(3, 0)
                    lnew.LowerBound = originalLi(i - 1).LowerBound
                    ' If a section boundary falls exactly on L1+L2, the following section lands
                    ' here with dL = 0.
                    lnew.Increment = L1 + L2 - originalLi(i - 1).LowerBound
                    lnew.UpperBound = L1 + L2
                    lnew.NonHelicalIndex = originalLi(i - 1).NonHelicalIndex
                    lnew.IsTampered = originalLi(i - 1).IsTampered
                    lnew.PreviousSection = originalLi(i - 1).PreviousSection

                    pile.Li.Add(lnew)
                    Return 'so if we did this, then we reached the depth of Pallowable in the soils and we can stop.
                End If

            Next


        End Sub

        ''' <summary>
        ''' Trims or lengthens the pile from the top instead: sections keep their lengths from the
        ''' toe upward and the toe is moved to L1+L2. This routine also sets pile.Lfix to the final
        ''' toe depth minus L1.
        ''' </summary>
        Public Sub TrimPileTolInverse(ByRef originalLi As List(Of Lsection), ByRef pile As MOD_Helical.Helical_Pile, ByVal L1 As Single, ByVal L2 As Single)

            'pile is the pile which we are trimming.

            'original Li is the (2,2,5) etc number of each section.

            'L1 is the nonhelical portion of pile which remains constant
            'L2 is the helical portion of pile

            pile.Li.Clear()
            Dim N As Integer = originalLi.Count

            ' The routine works on clones, so the shifts never alter originalLi, which the caller
            ' reuses for every depth.
            Dim LiTEST As New List(Of Lsection)
            Dim LICurr As Double = 0.0
            For Each l As Lsection In originalLi
                LiTEST.Add(l.clone)
                LICurr += l.Increment
            Next

            Dim LTotal As Double = L1 + L2 ' ending point of pile
            ' Every section is shifted by LTotal minus the pile's current total length, so the
            ' sections keep their lengths measured up from the toe and the toe moves to L1+L2. Any
            ' length change comes off the top. For example, sections 0-4 and 4-10 with L1+L2 = 8
            ' get an offset of -2 and become -2..2 and 2..8.
            Dim DLimadjust As Double = LTotal - LICurr 'ending point of pile - current bottom of pile

            For Each l As Lsection In LiTEST
                'adjust Li and Lf for DLimadjust
                l.UpperBound += DLimadjust
                l.LowerBound += DLimadjust
            Next

            'if DLimadjust is negative - we have to solve for what the negative portion is
            'Change Li and Lf which are < 0 to 0 - so no pile extension above 0

            Dim Ni As Integer = LiTEST.Count - 1
            For i = 0 To Ni

                ' A section lying wholly above zero after the shift is re-placed as 0..L1 with dL
                ' = L1, and the sections below it are restacked from its bottom.
                If LiTEST(i).LowerBound < 0 And LiTEST(i).UpperBound <= 0 Then
                    'so where Li < 0 and Lf<0 - we reenter the section by setting Li as 0 and Lf as L1
                    'then adjsuting dL to just = L1
                    LiTEST(i).Increment = L1
                    LiTEST(i).LowerBound = 0
                    LiTEST(i).UpperBound = L1

                    If i < N Then 'then we need to readjust the bottom of pile as well
                        For ik = i + 1 To Ni
                            LiTEST(ik).LowerBound = LiTEST(ik - 1).UpperBound 'so the bottom of the next pile is now dL long.
                            LiTEST(ik).UpperBound += LiTEST(ik).Increment
                        Next
                    End If


                End If
            Next

            For i = LiTEST.Count - 1 To 0 Step -1

                ' A section that still starts above zero is clipped at 0. In the example above,
                ' the top section becomes 0..2 with dL 2.
                If LiTEST(i).LowerBound < 0 Then

                    'basically the last pile... Li is always >= 0

                    LiTEST(i).LowerBound = 0
                    LiTEST(i).Increment = LiTEST(i).UpperBound - LiTEST(i).LowerBound
                End If

            Next

            'adjust top of pile to start at 0

            If LiTEST(0).LowerBound > 0 Then
                ' When the pile was lengthened the offset is positive, and the top section is
                ' stretched back up to 0. For example, 0-4 and 4-10 with L1+L2 = 13 become 0..7
                ' and 7..13.
                LiTEST(0).LowerBound = 0
                LiTEST(0).Increment = LiTEST(0).UpperBound
            End If
            'we have now dealt with the shortened piles.
            pile.Lfix = LiTEST(Ni).UpperBound - L1

            'and add the new list to Pile List.
            pile.Li.AddRange(LiTEST)

        End Sub

#End Region

        ''' <summary>
        ''' Adds the trapezoidal axial loads to the required loads in place. MyN1 below 0 takes the
        ''' worst value over stages 0 to GetNumberOfStages inclusive; otherwise only that stage is
        ''' used. With no trapezoidal loads, the inputs are left unchanged.
        ''' </summary>
        Public Sub AddTrapezoidalAxialLoadsToRequiredAxial(ByRef MyN1 As Integer, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator, ByRef reqLOAD As Double, ByRef reqLoadTen As Double)

            ' Starting at 0 means trapezoidal loads can only raise compression demand or make
            ' tension more negative, never offset either one.
            Dim trapComp As Double = 0
            Dim trapTen As Double = 0

            If MyTrapLoads IsNot Nothing Then
                If MyN1 < 0 Then
                    'all stages
                    For stage As Integer = 0 To DS1.GetNumberOfStages()
                        Dim stageCode As New SoilCodeDefaults.SoilCodeSet
                        DS1.Return_TempUserCode(stage, stageCode)
                        trapComp = Math.Max(MyTrapLoads.ReturnTrapezoidalLoadAxial(stage, False, stageCode.Cases(0)), trapComp)
                        trapTen = Math.Min(MyTrapLoads.ReturnTrapezoidalLoadAxial(stage, True, stageCode.Cases(0)), trapTen)
                    Next
                Else
                    Dim stageCode As New SoilCodeDefaults.SoilCodeSet
                    DS1.Return_TempUserCode(MyN1, stageCode)
                    trapComp = Math.Max(MyTrapLoads.ReturnTrapezoidalLoadAxial(MyN1, False, stageCode.Cases(0)), trapComp)
                    trapTen = Math.Min(MyTrapLoads.ReturnTrapezoidalLoadAxial(MyN1, True, stageCode.Cases(0)), trapTen)
                End If

                reqLOAD = reqLOAD + trapComp
                reqLoadTen = reqLoadTen + trapTen
            End If

        End Sub

        ''' <summary>
        ''' Fills RES.Lunbraced for stages 0 to nST inclusive, so it needs at least nST+1 entries.
        ''' </summary>
        Public Sub CalculateUnbracedLengths(ByRef DS As SummaryTableBuilder.DesignSection, ByRef nST As Integer, ByRef SP As MOD_Helical.Helical_Pile, ByRef RES As MOD_HelicalPileResults.HelicalPileResults)

            Dim i As Integer

            For i = 0 To nST
                DetermineIntersectionpointOfPileWithSurface(DS, i, SP, RES)

            Next

        End Sub

        Public Sub DetermineIntersectionpointOfPileWithSurface(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef SP As MOD_Helical.Helical_Pile, ByRef RES As MOD_HelicalPileResults.HelicalPileResults)

            Dim DistanceToSurface As Double
            Dim sLine As Double
            Dim Analyze As Boolean

            Dim s1() As Double, S2() As Double
            'so left or right side whichever works
            Dim INTERSECTX As Double
            Dim INTERSECTY As Double
            ' Any error below jumps to L0 with DistanceToSurface still 0, as does finding no
            ' intersection. The stored value is then only the custom length times kUnbraced.
            On Error GoTo L0
            DS.SetGroundSurfaceArray(MyN, s1, S2, True)


            ' Tan has a period of 180 degrees, so this is the slope of the pile axis itself. For a
            ' vertical axis, Math.Tan returns a very large finite value rather than infinity.
            sLine = Math.Tan((SP.Angle + 180) * Math.PI / 180)
            Analyze = ModMain.Find_Line_SurfaceIntersection(SP.X, SP.Z, sLine, INTERSECTX, INTERSECTY, s1, S2, True)
            ' The surface is searched with the True flag first, then with False, and the first hit
            ' is used.
            If Not Analyze Then
                Analyze = ModMain.Find_Line_SurfaceIntersection(SP.X, SP.Z, sLine, INTERSECTX, INTERSECTY, s1, S2, False)
            End If
            'to make the calculations simpler - round the intersection values to 8 decimals
            INTERSECTX = Math.Round(INTERSECTX, 8)
            INTERSECTY = Math.Round(INTERSECTY, 8)
            If Analyze Then
                DistanceToSurface = Math.Sqrt((SP.X - INTERSECTX) ^ 2 + (SP.Z - INTERSECTY) ^ 2)
                ' When SP.Z is below the intersection's Y, no length above the surface is counted.
                If SP.Z < INTERSECTY Then
                    DistanceToSurface = 0
                    'when pile intersects with installed surface - just make the distance =0
                End If
            End If
L0:
            If SP.UseCustomUnbraced Then DistanceToSurface += SP.LuV

            ' For example, a distance of 2.5 with LuV 0.5 and kUnbraced 2 stores 6.
            DistanceToSurface *= SP.kUnbraced

            RES.Lunbraced(MyN) = DistanceToSurface

        End Sub

        ''' <summary>
        ''' Torque is capacity divided by a torque factor. Methods 0 and 2 choose the capacity the
        ''' same way and differ only in where the factor comes from. Any other TorqueMethod returns
        ''' 0.
        ''' </summary>
        Public Function CalculateTorqueInstallation(ByRef MyN As Integer, ByRef H As Helical_Anchor, ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile, _
                                                ByRef HA As Helical_Analysis_Settings, ByRef RES As HelicalPileResults) As Double

            'MyN is the stress point number.

            Dim iTorque As Double

            Select Case HA.TorqueMethod

                Case 0 'UsingUltimateCapacity
                    Dim tempCape As Double
                    If HP.ShaftIsGrouted = True Then
                        tempCape = CapacityForTorqueInstallation(MyN, H, DS, SP, RES, HP, HA.TorqueMethodKt_CapacityMode)
                    Else
                        ' A capacity mode other than 0 or 1 leaves tempCape at 0, and so the
                        ' torque at 0.
                        Select Case HA.TorqueMethodKt_CapacityMode
                            Case 0
                                tempCape = RES.PultGEO(MyN)
                            Case 1
                                tempCape = Math.Max(RES.FXcylinderGEO_ULT(MyN), RES.FXindividualPlate_ULT(MyN))
                        End Select
                    End If
                    Dim tempKT As Double = -1
                    tempKT = TorqueInstallationProfiles(HA.TorqueFactorProfile).ReturnTorqueInstallationFactor(H.Dp)
                    ' For example, a capacity of 90 over a factor of 9 gives 10. A zero factor
                    ' gives Infinity, since this is Double division.
                    iTorque = tempCape / tempKT

                Case 1 'IT has to be Bulb based at this point: assuming capacty is determine using a Bulb and torque is determined using the bulb
                    ' 24 December 2024 - replaced due to issues with previous method
                    iTorque = InstallationTorqueWithFrictionMethod(MyN, DS, SP, H, RES)
                Case 2 '24 December 2024 - perko
                    Dim tempCape As Double
                    If HP.ShaftIsGrouted = True Then
                        tempCape = CapacityForTorqueInstallation(MyN, H, DS, SP, RES, HP, HA.TorqueMethodKt_CapacityMode)
                    Else
                        Select Case HA.TorqueMethodKt_CapacityMode
                            Case 0
                                tempCape = RES.PultGEO(MyN)
                            Case 1
                                tempCape = Math.Max(RES.FXcylinderGEO_ULT(MyN), RES.FXindividualPlate_ULT(MyN))
                        End Select
                    End If
                    Dim tempKT As Double = -1
                    tempKT = TorqueFactorPerko2024(H.Dp, DS.ProjectInfo)
                    iTorque = tempCape / tempKT
            End Select

            Return iTorque

        End Function

    End Class

End Module
