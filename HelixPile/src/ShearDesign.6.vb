Imports System.Math

Partial Module ShearDesign
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Searches the rebar catalogue for the smallest-diameter bar that passes the filters and
        ''' puts it in a trial section. The trial section is run against every load case, and the
        ''' required areas found are turned into sorted option lists. Those lists are shown in a
        ''' selection dialog, and the chosen bar name, area, diameter, standard and Position2 are
        ''' written into ReturnedSect's first top and/or bottom layer. The result is IsOptimized,
        ''' which starts from a BinaryResources constant and is reassigned only when the user makes
        ''' or cancels a choice.
        ''' </summary>
        Public Function OptimizeConcreteSection(ByRef ReturnedSect As SectionModule.ConcreteSection, ByRef IsUnderWater As Boolean, ByRef SectInfo As ConcreteCodeDefaults.ConcreteCode, ByRef ConcMatIndex As Integer, ByRef IsHeadedPile As Boolean, ByRef RoundOptions As ProjectInfoHelper.ProjectInfo2, ByRef W_slabAdditional As Double, ByRef IsSlabN As Boolean, ByRef dvrls() As Double, ByRef SectDesignResult() As BeamLoadFunctions.BeamLoad, ByRef D_min_top As Double, ByRef D_max_top As Double, ByRef RequiredBarArea() As MaterialRoutines.Material, ByRef RequiredBarAreaTension() As MaterialRoutines.Material, ByRef ErrorString As String, ByRef returnedNumofDesignSections As Integer, ByRef adjustBarsByWidth As Boolean, ByRef returnReferencedData As Boolean, ByRef MinBarStandard As Integer, Optional NumOfRebarsToUse As Integer = -1, Optional RebarSpacing As Double = -1.0, Optional ByVal AdjustPile As Boolean = False) As Boolean

            Dim jBar, iBar As Integer
            Dim W_slab As Double
            Dim RequiredTotalAreaList() As Double
            Dim RequiredTotalAreaList_top() As Double
            Dim StringRebarOptions() As Integer
            Dim StringRebarOptions_top() As Integer
            Dim TensionRebarsIndex() As Integer
            Dim TensionRebarsIndex_top() As Integer
            Dim StrReturnedListWindow() As String
            Dim StrReturnedListWindow_top() As String
            Dim B_req As Integer
            ' LastResult is the upper bound of SectDesignResult. Every load-case loop below runs
            ' up to it and indexes dvrls with the same counter, so dvrls must be at least as long
            ' as SectDesignResult.
            Dim LastResult As Integer = SectDesignResult.GetUpperBound(BinaryResources.GetInt(1))
            Dim IsOptimized As Boolean = BinaryResources.GetInt(1) <> 0
            ' These per-case arrays share one length derived from LastResult and are indexed by
            ' B_req. The area calculations fill them, and the fallback single-case checks
            ' overwrite their first entries.
            Dim ReqArea_Top(LastResult + BinaryResources.GetInt(0) - 1) As Double
            Dim ReqArea_Bot(LastResult + BinaryResources.GetInt(0) - 1) As Double
            Dim CalcResult_Top(LastResult + BinaryResources.GetInt(0) - 1) As Boolean
            Dim CalcResult_Bot(LastResult + BinaryResources.GetInt(0) - 1) As Boolean
            Dim Str_Top(LastResult + BinaryResources.GetInt(0) - 1) As String
            Dim Str_Bot(LastResult + BinaryResources.GetInt(0) - 1) As String
            Dim ErrorStrings(LastResult + BinaryResources.GetInt(0) - 1) As String
            ' Starts at -1 and goes up by a BinaryResources step once for each catalogue bar that
            ' passes every filter. The count test after the scan decides whether any design work
            ' is done at all.
            Dim NumOfRebarsToUse_OptSect As Integer = -1
            Dim OptSectIndex As Integer = CInt(ReturnedSect.RStop(BinaryResources.GetInt(1)).Position2)
            Dim RebarDToUse_OptSect As Integer = -1
            ' MinMinBarD starts at a BinaryResources constant and drops to each smaller qualifying
            ' diameter. RebarDToUse_OptSect keeps the catalogue index of that bar and stays -1 if
            ' no bar beats the starting value.
            Dim MinMinBarD As Double = BinaryResources.GetDouble(314)
            ' When this flag is False, catalogue bars marked IsTension are skipped as candidates
            ' in both scans.
            Dim IncludeFlaggedBars As Boolean = CBool(BinaryResources.GetInt(1))
            ' These copies equal D_min_top and D_max_top at this point. They are passed separately
            ' to ReturnRequiredBarsAreaList next to the original limits.
            Dim ReturnedD_min_top As Double = D_min_top
            Dim ReturnedD_max_top As Double = D_max_top
            Dim Design_M As SectionModule.ConcreteSection

            ' The dry and underwater scans differ only in that the dry one tests each diameter
            ' against both the copied and the original limits. Because the copies still equal the
            ' originals here, both scans accept the same bars.
            If Not IsUnderWater Then
                For iBar = BinaryResources.GetInt(1) To CountryLookup.Rebars().GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    Dim positive_M_Logic As Boolean = CBool(BinaryResources.GetInt(0))
                    If Not IncludeFlaggedBars AndAlso CountryLookup.Rebars(iBar).IsTension Then positive_M_Logic = CBool(BinaryResources.GetInt(1))
                    ' The standard filter uses non-short-circuit Or, so all three tests are
                    ' evaluated. A bar passes if returnedNumofDesignSections equals a
                    ' BinaryResources value, or equals the bar's Standard, or if the smaller of
                    ' the two equals another BinaryResources value.
                    If positive_M_Logic AndAlso (returnedNumofDesignSections = BinaryResources.GetInt(1) Or CountryLookup.Rebars(iBar).Standard = returnedNumofDesignSections Or Math.Min(CountryLookup.Rebars(iBar).Standard, returnedNumofDesignSections) = BinaryResources.GetInt(3)) Then
                        ' Each diameter comparison is negated, mapped to 1 or 0, and compared with
                        ' the same BinaryResources value. Both results must match, joined with
                        ' non-short-circuit And.
                        If If(Not (CountryLookup.Rebars(iBar).Diameter >= ReturnedD_min_top), 1, 0) = BinaryResources.GetInt(1) And If(Not (CountryLookup.Rebars(iBar).Diameter <= ReturnedD_max_top), 1, 0) = BinaryResources.GetInt(1) Then
                            If If(Not (CountryLookup.Rebars(iBar).Diameter >= D_min_top), 1, 0) = BinaryResources.GetInt(1) And If(Not (CountryLookup.Rebars(iBar).Diameter <= D_max_top), 1, 0) = BinaryResources.GetInt(1) Then
                                NumOfRebarsToUse_OptSect += BinaryResources.GetInt(0)
                                ' The strict less-than keeps the first bar in catalogue order when
                                ' several bars share the smallest diameter.
                                If CountryLookup.Rebars(iBar).Diameter < MinMinBarD Then
                                    MinMinBarD = CountryLookup.Rebars(iBar).Diameter
                                    RebarDToUse_OptSect = iBar
                                End If
                            End If
                        End If
                    End If
                Next
            Else
                For jBar = BinaryResources.GetInt(1) To CountryLookup.Rebars().GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    Dim positive_M_Logic As Boolean = CBool(BinaryResources.GetInt(0))
                    If Not IncludeFlaggedBars AndAlso CountryLookup.Rebars(jBar).IsTension Then positive_M_Logic = CBool(BinaryResources.GetInt(1))
                    If positive_M_Logic AndAlso (CountryLookup.Rebars(jBar).Standard = returnedNumofDesignSections Or returnedNumofDesignSections = BinaryResources.GetInt(1) Or Math.Min(CountryLookup.Rebars(jBar).Standard, returnedNumofDesignSections) = BinaryResources.GetInt(3)) Then
                        If If(Not (CountryLookup.Rebars(jBar).Diameter >= D_min_top), 1, 0) = BinaryResources.GetInt(1) And If(Not (CountryLookup.Rebars(jBar).Diameter <= D_max_top), 1, 0) = BinaryResources.GetInt(1) Then
                            NumOfRebarsToUse_OptSect += BinaryResources.GetInt(0)
                            If CountryLookup.Rebars(jBar).Diameter < MinMinBarD Then
                                MinMinBarD = CountryLookup.Rebars(jBar).Diameter
                                RebarDToUse_OptSect = jBar
                            End If
                        End If
                    End If
                Next
            End If

            ' If too few candidates were counted, nothing below runs and the method returns
            ' IsOptimized unchanged.
            If NumOfRebarsToUse_OptSect >= BinaryResources.GetInt(1) Then
                LastResult = SectDesignResult.GetUpperBound(BinaryResources.GetInt(1))
                ' Design_M is a new section passed to ReturnedSect.Copy. The trial bar is then set
                ' on its first bottom and top layers, and only Design_M goes into the area
                ' calculations, while choices are written to ReturnedSect.
                Design_M = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
                ReturnedSect.Copy(Design_M)
                Design_M.RSbot(BinaryResources.GetInt(1)).Bar.SteelArea = CountryLookup.Rebars(RebarDToUse_OptSect).SteelArea
                Design_M.RSbot(BinaryResources.GetInt(1)).Bar.Diameter = CountryLookup.Rebars(RebarDToUse_OptSect).Diameter
                Design_M.RSbot(BinaryResources.GetInt(1)).Bar.Name = CountryLookup.Rebars(RebarDToUse_OptSect).Name
                Design_M.RStop(BinaryResources.GetInt(1)).Bar.SteelArea = CountryLookup.Rebars(RebarDToUse_OptSect).SteelArea
                Design_M.RStop(BinaryResources.GetInt(1)).Bar.Diameter = CountryLookup.Rebars(RebarDToUse_OptSect).Diameter
                Design_M.RStop(BinaryResources.GetInt(1)).Bar.Name = CountryLookup.Rebars(RebarDToUse_OptSect).Name

                Dim ConcSectArea As Double = ReturnedSect.Weight

                ' For slabs, W_slab comes from SlabDesign.W_Slab using the unit weight at the
                ' section's ConcMatIndex. It is multiplied by W_slabAdditional raised to a
                ' BinaryResources power and divided by a BinaryResources constant. When IsSlabN is
                ' False, W_slab stays 0 and moments are used alone.
                If IsSlabN Then W_slab = SlabDesign.W_Slab(ReturnedSect, RoundOptions.UnitSystem, RoundOptions, RequiredBarAreaTension(ReturnedSect.ConcMatIndex).UnitWeight) * W_slabAdditional ^ BinaryResources.GetDouble(DepthDivisor) / BinaryResources.GetDouble(93)

                If IsUnderWater Then
                    iBar = BinaryResources.GetInt(1)
                    OptSectIndex = Math.Max(OptSectIndex, BinaryResources.GetInt(IndexSeventeen))
                End If

                ' The section Type picks the one-sided path, which has one option list, a
                ' single-choice dialog and writes only the top layer. The other path handles the
                ' two faces separately.
                If ReturnedSect.Type = BinaryResources.GetInt(IndexFifteen) Then
                    Dim FluxAreaReq As Boolean = CBool(BinaryResources.GetInt(0))
                    Dim MaxReqArea As Double

                    For B_req = BinaryResources.GetInt(1) To LastResult Step BinaryResources.GetInt(0)
                        Dim FlexReinfReq As New FormulaFormatting.FractionBuilder
                        Dim LoadsMu_req As New SectionXmlHelper.ElementForces
                        ' The load case's magnitude has W_slab added and is scaled by that case's
                        ' dvrls factor. For example, MomentX -40, W_slab 5 and dvrls 1.2 give Mxx
                        ' (40+5)×1.2 = 54; the axial force uses the same factor.
                        LoadsMu_req.Mxx = (Math.Abs(SectDesignResult(B_req).MomentX) + W_slab) * dvrls(B_req)
                        LoadsMu_req.AxialForce = SectDesignResult(B_req).AxialForce * dvrls(B_req)
                        ' The Boolean result goes into CalcResult_Top, and ReqArea_Top(B_req) is
                        ' read afterwards as this case's required area. This path passes
                        ' AdjustPile through, whereas the two-sided calls pass a fixed
                        ' BinaryResources flag.
                        CalcResult_Top(B_req) = ConcreteSectionDirect_Calculate_As_req(Design_M, ErrorStrings(B_req), RoundOptions, SlabDesign.MaterialCodes(ConcMatIndex), LoadsMu_req, FlexReinfReq, adjustBarsByWidth, BinaryResources.GetInt(0) <> 0, Str_Top(B_req), ReqArea_Top(B_req), ConcMatIndex, RequiredBarArea, RequiredBarAreaTension, RoundOptions, BinaryResources.GetInt(1) <> 0, RebarSpacing, AdjustPile)
                        ' A failing case sets FluxAreaReq. A successful case raises MaxReqArea, so
                        ' the governing area is the largest over the successful cases; areas 300,
                        ' 450 and 410 give 450.
                        If Not CalcResult_Top(B_req) Then
                            FluxAreaReq = CBool(BinaryResources.GetInt(1))
                        Else
                            MaxReqArea = Math.Max(MaxReqArea, ReqArea_Top(B_req))
                        End If
                    Next

                    If FluxAreaReq Then
                        Dim DtempZed As Double = BinaryResources.GetDouble(43)
                        If RoundOptions.UnitSystem > BinaryResources.GetInt(0) Then DtempZed = RoundOptions.Scale * BinaryResources.GetDouble(1010)
                        ' This takes Height minus the first top layer's CentreCoord times a
                        ' factor, multiplies by a constant, divides by DtempZed, and rounds with
                        ' CInt, which rounds halves to even (12.5 becomes 12). DtempZed is a fixed
                        ' constant, or Scale times a constant for the other unit systems. The
                        ' result is passed where the two-sided path passes NumOfRebarsToUse.
                        Dim DtempZed_int As Integer = CInt(((ReturnedSect.Height - ReturnedSect.RStop(BinaryResources.GetInt(1)).CentreCoord * BinaryResources.GetDouble(DepthDivisor)) * BinaryResources.GetDouble(10)) / DtempZed)

                        ' RequiredTotalAreaList, TensionRebarsIndex and StringRebarOptions are
                        ' filled as parallel lists. The sort must reorder all three together, and
                        ' the dialog's selected index reads the same position from each.
                        ReturnRequiredBarsAreaList(MaxReqArea, BinaryResources.GetInt(0) <> 0, returnedNumofDesignSections, ReturnedD_min_top, ReturnedD_max_top, D_min_top, D_max_top, RequiredTotalAreaList, TensionRebarsIndex, StringRebarOptions, BinaryResources.GetInt(IndexSeventeen), returnReferencedData, MinBarStandard, DtempZed_int, BinaryResources.GetInt(0) <> 0)
                        SortReinforcementOptionsList(TensionRebarsIndex, RequiredTotalAreaList, StringRebarOptions, BinaryResources.GetInt(IndexTwentyOne))
                        GenerateReinforcementOptionStrings(RequiredTotalAreaList, StringRebarOptions, TensionRebarsIndex, RoundOptions, StrReturnedListWindow)

                        Dim FormHeader As String = TextDecoder.Decode("", 63072)
                        Dim FormTopLabel As String = TextDecoder.Decode("", 61062)

                        ' The dialog is built and MyVAL read immediately. The value is an index
                        ' into the sorted lists, and values below the BinaryResources threshold
                        ' leave ReturnedSect untouched.
                        Dim selectedNumber As Integer = (New HelixPile.FRM_OptimizeSlabsSelect(StrReturnedListWindow, FormHeader, FormTopLabel)).MyVAL

                        If selectedNumber >= BinaryResources.GetInt(1) Then
                            ' The catalogue bar at the chosen list position sets the first top
                            ' layer's area, diameter, name and standard. The matching
                            ' StringRebarOptions entry becomes its Position2.
                            ReturnedSect.RStop(BinaryResources.GetInt(1)).Bar.SteelArea = CountryLookup.Rebars(TensionRebarsIndex(selectedNumber)).SteelArea
                            ReturnedSect.RStop(BinaryResources.GetInt(1)).Bar.Diameter = CountryLookup.Rebars(TensionRebarsIndex(selectedNumber)).Diameter
                            ReturnedSect.RStop(BinaryResources.GetInt(1)).Bar.Name = CountryLookup.Rebars(TensionRebarsIndex(selectedNumber)).Name
                            ReturnedSect.RStop(BinaryResources.GetInt(1)).Bar.Standard = CountryLookup.Rebars(TensionRebarsIndex(selectedNumber)).Standard
                            ReturnedSect.RStop(BinaryResources.GetInt(1)).Position2 = StringRebarOptions(selectedNumber)
                            IsOptimized = BinaryResources.GetInt(0) <> 0
                        End If
                    End If
                Else
                    ' Each load case goes to one face only, decided by comparing MomentX with a
                    ' BinaryResources threshold. Each face keeps its own failure flag and its own
                    ' largest successful required area.
                    Dim ReqA_duetotop As Double
                    Dim ReqA_duetobot As Double
                    Dim OptimizeConcreteSection_Top As Boolean = BinaryResources.GetInt(0) <> 0
                    Dim OptimizeConcreteSection_Bot As Boolean = BinaryResources.GetInt(0) <> 0

                    ' The _Flux_Req flags start at one BinaryResources value and change as soon as
                    ' any case reaches that face. Afterwards they choose between building that
                    ' face's list from the accumulated area and running a single fallback check.
                    Dim OptimizeConcreteSection_Top_Flux_Req As Boolean = CBool(BinaryResources.GetInt(1))
                    Dim OptimizeConcreteSection_Bot_Flux_Req As Boolean = CBool(BinaryResources.GetInt(1))

                    Dim FlexReinfReq As FormulaFormatting.FractionBuilder
                    Dim LoadsMu_req As SectionXmlHelper.ElementForces

                    For B_req = BinaryResources.GetInt(1) To LastResult Step BinaryResources.GetInt(0)
                        ' A new FractionBuilder and ElementForces are made for every case. The
                        ' instances from the last case stay in scope and are reused by the
                        ' fallback checks below.
                        FlexReinfReq = New FormulaFormatting.FractionBuilder
                        LoadsMu_req = New SectionXmlHelper.ElementForces

                        If SectDesignResult(B_req).MomentX < BinaryResources.GetDouble(8) Then
                            LoadsMu_req.Mxx = (Math.Abs(SectDesignResult(B_req).MomentX) + W_slab) * dvrls(B_req)
                            LoadsMu_req.AxialForce = SectDesignResult(B_req).AxialForce * dvrls(B_req)
                            CalcResult_Top(B_req) = ConcreteSectionDirect_Calculate_As_req(Design_M, ErrorStrings(B_req), RoundOptions, SlabDesign.MaterialCodes(ConcMatIndex), LoadsMu_req, FlexReinfReq, adjustBarsByWidth, BinaryResources.GetInt(0) <> 0, Str_Top(B_req), ReqArea_Top(B_req), ConcMatIndex, RequiredBarArea, RequiredBarAreaTension, RoundOptions, BinaryResources.GetInt(1) <> 0, RebarSpacing, BinaryResources.GetInt(1) <> 0)
                            OptimizeConcreteSection_Top_Flux_Req = CBool(BinaryResources.GetInt(0))

                            If Not CalcResult_Top(B_req) Then
                                OptimizeConcreteSection_Top = BinaryResources.GetInt(1) <> 0
                            Else
                                ReqA_duetotop = Math.Max(ReqA_duetotop, ReqArea_Top(B_req))
                            End If
                        Else
                            LoadsMu_req.Mxx = (Math.Abs(SectDesignResult(B_req).MomentX) + W_slab) * dvrls(B_req)
                            LoadsMu_req.AxialForce = SectDesignResult(B_req).AxialForce * dvrls(B_req)
                            ' The bottom call differs from the top one only in its eighth flag and
                            ' in writing Str_Bot, ReqArea_Bot and CalcResult_Bot.
                            CalcResult_Bot(B_req) = ConcreteSectionDirect_Calculate_As_req(Design_M, ErrorStrings(B_req), RoundOptions, SlabDesign.MaterialCodes(ConcMatIndex), LoadsMu_req, FlexReinfReq, adjustBarsByWidth, BinaryResources.GetInt(1) <> 0, Str_Bot(B_req), ReqArea_Bot(B_req), ConcMatIndex, RequiredBarArea, RequiredBarAreaTension, RoundOptions, BinaryResources.GetInt(1) <> 0, RebarSpacing, BinaryResources.GetInt(1) <> 0)
                            OptimizeConcreteSection_Bot_Flux_Req = CBool(BinaryResources.GetInt(0))
                            If Not CalcResult_Bot(B_req) Then
                                OptimizeConcreteSection_Bot = BinaryResources.GetInt(1) <> 0
                            Else
                                ReqA_duetobot = Math.Max(ReqA_duetobot, ReqArea_Bot(B_req))
                            End If
                        End If
                    Next
                    ' Both failure flags are turned into 1 or 0 and tested against the same
                    ' BinaryResources value with non-short-circuit And. The option lists and
                    ' dialog are skipped only when both match.
                    If Not (If(OptimizeConcreteSection_Bot, 1, 0) = BinaryResources.GetInt(1) And If(OptimizeConcreteSection_Top, 1, 0) = BinaryResources.GetInt(1)) Then
                        If OptimizeConcreteSection_Top_Flux_Req Then
                            ReturnRequiredBarsAreaList(ReqA_duetotop, BinaryResources.GetInt(1) <> 0, returnedNumofDesignSections, ReturnedD_min_top, ReturnedD_max_top, D_min_top, D_max_top, RequiredTotalAreaList, TensionRebarsIndex, StringRebarOptions, BinaryResources.GetInt(IndexSeventeen), returnReferencedData, MinBarStandard, NumOfRebarsToUse, BinaryResources.GetInt(0) <> 0)
                        Else
                            ' Fallback when no case reached the top face: the first load case is
                            ' rerun with Mxx set to a BinaryResources constant times its dvrls
                            ' factor. The resulting failure flag decides between returning
                            ' IsOptimized unchanged and building the top list from ReqA_duetotop.
                            B_req = BinaryResources.GetInt(1)
                            LoadsMu_req.Mxx = BinaryResources.GetDouble(DepthDivisor) * dvrls(B_req)
                            LoadsMu_req.AxialForce = SectDesignResult(B_req).AxialForce * dvrls(B_req)
                            CalcResult_Top(B_req) = ConcreteSectionDirect_Calculate_As_req(Design_M, ErrorStrings(B_req), RoundOptions, SlabDesign.MaterialCodes(ConcMatIndex), LoadsMu_req, FlexReinfReq, adjustBarsByWidth, BinaryResources.GetInt(0) <> 0, Str_Top(B_req), ReqArea_Top(B_req), ConcMatIndex, RequiredBarArea, RequiredBarAreaTension, RoundOptions, BinaryResources.GetInt(1) <> 0, RebarSpacing, BinaryResources.GetInt(1) <> 0)
                            If Not CalcResult_Top(B_req) Then
                                OptimizeConcreteSection_Top = BinaryResources.GetInt(1) <> 0
                            Else
                                ReqA_duetotop = Math.Max(ReqA_duetotop, ReqArea_Top(B_req))
                            End If

                            If Not OptimizeConcreteSection_Top Then Return IsOptimized

                            ReturnRequiredBarsAreaList(ReqA_duetotop, BinaryResources.GetInt(1) <> 0, returnedNumofDesignSections, ReturnedD_min_top, ReturnedD_max_top, D_min_top, D_max_top, RequiredTotalAreaList, TensionRebarsIndex, StringRebarOptions, BinaryResources.GetInt(IndexSeventeen), returnReferencedData, MinBarStandard, NumOfRebarsToUse, BinaryResources.GetInt(0) <> 0)
                        End If

                        ' Options for the bottom face go into the arrays with the _top suffix.
                        ' These feed the dialog's second list, and the selection from them is
                        ' written to RSbot.
                        If OptimizeConcreteSection_Bot_Flux_Req Then
                            ReturnRequiredBarsAreaList(ReqA_duetobot, BinaryResources.GetInt(1) <> 0, returnedNumofDesignSections, ReturnedD_min_top, ReturnedD_max_top, D_min_top, D_max_top, RequiredTotalAreaList_top, TensionRebarsIndex_top, StringRebarOptions_top, BinaryResources.GetInt(IndexSeventeen), returnReferencedData, MinBarStandard, NumOfRebarsToUse, BinaryResources.GetInt(0) <> 0)
                        Else
                            ' This mirrors the top fallback. It overwrites entry one of the bottom
                            ' arrays and returns early with IsOptimized unchanged when the failure
                            ' flag is not set.
                            B_req = BinaryResources.GetInt(1)
                            LoadsMu_req.Mxx = BinaryResources.GetDouble(DepthDivisor) * dvrls(B_req)
                            LoadsMu_req.AxialForce = SectDesignResult(B_req).AxialForce * dvrls(B_req)
                            CalcResult_Bot(B_req) = ConcreteSectionDirect_Calculate_As_req(Design_M, ErrorStrings(B_req), RoundOptions, SlabDesign.MaterialCodes(ConcMatIndex), LoadsMu_req, FlexReinfReq, adjustBarsByWidth, BinaryResources.GetInt(1) <> 0, Str_Bot(B_req), ReqArea_Bot(B_req), ConcMatIndex, RequiredBarArea, RequiredBarAreaTension, RoundOptions, BinaryResources.GetInt(1) <> 0, RebarSpacing, BinaryResources.GetInt(1) <> 0)
                            If Not CalcResult_Bot(B_req) Then
                                OptimizeConcreteSection_Bot = BinaryResources.GetInt(1) <> 0
                            Else
                                ReqA_duetobot = Math.Max(ReqA_duetobot, ReqArea_Bot(B_req))
                            End If

                            If Not OptimizeConcreteSection_Bot Then Return IsOptimized

                            ReturnRequiredBarsAreaList(ReqA_duetobot, BinaryResources.GetInt(1) <> 0, returnedNumofDesignSections, ReturnedD_min_top, ReturnedD_max_top, D_min_top, D_max_top, RequiredTotalAreaList_top, TensionRebarsIndex_top, StringRebarOptions_top, BinaryResources.GetInt(IndexSeventeen), returnReferencedData, MinBarStandard, NumOfRebarsToUse, BinaryResources.GetInt(0) <> 0)
                        End If

                        ' Both parallel list sets are sorted with the same BinaryResources key
                        ' before being formatted, so dialog positions match the catalogue indices.
                        SortReinforcementOptionsList(TensionRebarsIndex, RequiredTotalAreaList, StringRebarOptions, BinaryResources.GetInt(IndexTwentyOne))
                        SortReinforcementOptionsList(TensionRebarsIndex_top, RequiredTotalAreaList_top, StringRebarOptions_top, BinaryResources.GetInt(IndexTwentyOne))

                        GenerateReinforcementOptionStrings(RequiredTotalAreaList, StringRebarOptions, TensionRebarsIndex, RoundOptions, StrReturnedListWindow)

                        GenerateReinforcementOptionStrings(RequiredTotalAreaList_top, StringRebarOptions_top, TensionRebarsIndex_top, RoundOptions, StrReturnedListWindow_top)

                        ' FlangeWidth is rounded to RoundOptions.Alignment decimal places and
                        ' followed by RoundOptions.Finish. For example, 1200.456 with two places
                        ' becomes 1200.46 plus that suffix. A non-empty ErrorString replaces the
                        ' usual header prefix.
                        Dim strExcel As String = Math.Round(Design_M.FlangeWidth, RoundOptions.Alignment) & RoundOptions.Finish
                        Dim FormHeader As String = TextDecoder.Decode("", 59269) & strExcel
                        If ErrorString <> "" Then
                            FormHeader = ErrorString & TextDecoder.Decode("", 62815) & strExcel
                        End If
                        Dim FormSidelLabel As String = TextDecoder.Decode("", 59118)
                        Dim FormTopLabel As String = TextDecoder.Decode("", 58757)
                        Dim SelectDialogForm As New HelixPile.FRM_OptimizeSlabsSelect(StrReturnedListWindow, FormHeader, FormSidelLabel, BinaryResources.GetInt(1), StrReturnedListWindow_top, FormTopLabel, BinaryResources.GetInt(1))
                        ' If GetValsB is False, IsOptimized is set and no layer changes. Otherwise
                        ' MyVAL chooses the top-layer option and MyVAL2 the bottom-layer option,
                        ' and each is applied on its own when it meets the threshold.
                        If Not SelectDialogForm.GetValsB Then
                            IsOptimized = BinaryResources.GetInt(1) <> 0
                        Else
                            Dim selectedNumber As Integer = SelectDialogForm.MyVAL
                            Dim selectedNumber2 As Integer = SelectDialogForm.MyVAL2
                            If selectedNumber >= BinaryResources.GetInt(1) Then
                                ReturnedSect.RStop(BinaryResources.GetInt(1)).Bar.SteelArea = CountryLookup.Rebars(TensionRebarsIndex(selectedNumber)).SteelArea
                                ReturnedSect.RStop(BinaryResources.GetInt(1)).Bar.Diameter = CountryLookup.Rebars(TensionRebarsIndex(selectedNumber)).Diameter
                                ReturnedSect.RStop(BinaryResources.GetInt(1)).Bar.Name = CountryLookup.Rebars(TensionRebarsIndex(selectedNumber)).Name
                                ReturnedSect.RStop(BinaryResources.GetInt(1)).Bar.Standard = CountryLookup.Rebars(TensionRebarsIndex(selectedNumber)).Standard
                                ReturnedSect.RStop(BinaryResources.GetInt(1)).Position2 = StringRebarOptions(selectedNumber)
                                IsOptimized = BinaryResources.GetInt(0) <> 0
                            End If
                            If selectedNumber2 >= BinaryResources.GetInt(1) Then
                                ReturnedSect.RSbot(BinaryResources.GetInt(1)).Bar.SteelArea = CountryLookup.Rebars(TensionRebarsIndex_top(selectedNumber2)).SteelArea
                                ReturnedSect.RSbot(BinaryResources.GetInt(1)).Bar.Diameter = CountryLookup.Rebars(TensionRebarsIndex_top(selectedNumber2)).Diameter
                                ReturnedSect.RSbot(BinaryResources.GetInt(1)).Bar.Name = CountryLookup.Rebars(TensionRebarsIndex_top(selectedNumber2)).Name
                                ReturnedSect.RSbot(BinaryResources.GetInt(1)).Bar.Standard = CountryLookup.Rebars(TensionRebarsIndex_top(selectedNumber2)).Standard
                                ReturnedSect.RSbot(BinaryResources.GetInt(1)).Position2 = StringRebarOptions_top(selectedNumber2)
                                IsOptimized = BinaryResources.GetInt(0) <> 0
                            End If
                        End If
                    End If
                End If
            End If

            Return IsOptimized

        End Function

    End Class

End Module
