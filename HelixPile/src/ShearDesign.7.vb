Imports DeepEx2
Imports HelixPile.QuadTriangulator

Partial Module ShearDesign

    '''    Concrete Slab  direct calculate
    '''    Combined bending and axial force
    Partial Public Class ShearCalculator


#Region "Optimize Slabs"

        ''' Optimize Concrete Section Direction, with min and max spacing
        Public Function OptimizeConcreteSectionWithMinMaxSpacing(ByRef Conc As SectionModule.ConcreteSection, ByRef MonoReinforcement As Boolean, ByRef ConcCode As ConcreteCodeDefaults.ConcreteCode, ByRef ConcLawIndex As Integer, ByRef FcdRed As Boolean, ByRef concreteSec As ProjectInfoHelper.ProjectInfo2, ByRef hf As Double, ByRef bNeedisHorizbots As Boolean, ByRef bHorizBotsFactor As Double(), ByRef cLoads As BeamLoadFunctions.BeamLoad(), ByRef dMinBarDiameter As Double, ByRef dMaxBarDiameter As Double, ByRef P_pointsTop As MaterialRoutines.Material(), ByRef P_pointsBot As MaterialRoutines.Material(), ByRef dAFreeLimit As String, ByRef eMinStandartBar As Integer, ByRef bUseRebarFromListOnly As Boolean, ByRef bUseImposedRebarList As Boolean, ByRef iMaxCoverBar As Integer, Optional ByVal sTitleSuffix As String = "", Optional ByVal doValidateSpacing As Boolean = False, Optional ByVal minSpacingFactor As Double = -1, Optional ByVal maxSpacingFactor As Double = -1) As Boolean
            ' iReinfAlt is never assigned before the first scan, so in that scan it holds its
            ' default of zero; the second scan uses it as its loop counter.
            Dim iReinfAlt As Integer
            Dim R As FormulaFormatting.FractionBuilder
            Dim dSelfWeightMoment As Double
            Dim Reqd_Ab As SectionXmlHelper.ElementForces
            Dim rebAreasTop As Double()
            Dim rebAreasBot As Double()
            Dim numOfBarsTop As Integer()
            Dim numOfBarsBot As Integer()
            Dim barIndexesTop As Integer()
            Dim barIndexesBot As Integer()
            Dim optionsTop As String()
            Dim optionsBot As String()
            Dim dFinalAreq As Double
            Dim dFinalAtopreq As Double
            Dim dFinalAbotreq As Double
            Dim iCase As Integer
            ' Every per-case array below is sized from the bounds of cLoads, so bHorizBotsFactor
            ' must have at least as many entries. The fallback paths further down read case 0
            ' directly, so they need at least one load.
            Dim UpperBoundIndes As Integer = cLoads.GetUpperBound(0)
            Dim bGoodOptimization As Boolean = False
            Dim As_req1 As Double() = New Double(UpperBoundIndes) {}
            Dim As_req2 As Double() = New Double(UpperBoundIndes) {}
            Dim bStressOk1 As Boolean() = New Boolean(UpperBoundIndes) {}
            Dim bStressOk2 As Boolean() = New Boolean(UpperBoundIndes) {}
            Dim cls1 As String() = New String(UpperBoundIndes) {}
            Dim cls2 As String() = New String(UpperBoundIndes) {}
            Dim LoadCaseString As String() = New String(UpperBoundIndes) {}
            Dim i_Reinf As Integer
            ' Starts at -1, so a value of 0 or more after the scans means at least one catalogue
            ' bar passed the filters.
            Dim nGoodReinf As Integer = -1
            ' Seeded from the bar count held in Position2 of the first top layer. It is raised
            ' only on the mono-reinforcement path.
            Dim iMinTopAst As Integer = CInt(Conc.RStop(0).Position2)
            Dim iMinRebarBot As Integer = -1
            ' A stored starting value that the scans lower to the smallest qualifying diameter.
            ' iMinRebarBot stays -1 until a bar qualifies.
            Dim dMinRebarBot As Double = BinaryResources.GetDouble(314)
            Dim dMinDiam As Double = dMinBarDiameter
            Dim dMaxDiam As Double = dMaxBarDiameter
            Dim SectionCopy As SectionModule.ConcreteSection

            ' Both branches scan the whole rebar catalogue to count qualifying bars and find the
            ' thinnest one. The mono branch checks only the outer diameter limits, while the other
            ' branch checks them twice, once through the dMinDiam/dMaxDiam copies.
            If Not MonoReinforcement Then
                For i_Reinf = 0 To CountryLookup.Rebars().GetUpperBound(0)
                    ' A bar qualifies when no standard is imposed (zero), when its standard equals
                    ' the requested one, or when the smaller of the two standards equals a stored
                    ' integer. It must also lie within the diameter range.
                    If (eMinStandartBar = 0 Or CountryLookup.Rebars(i_Reinf).Standard = eMinStandartBar Or Math.Min(CountryLookup.Rebars(iReinfAlt).Standard, eMinStandartBar) = BinaryResources.GetInt(3)) AndAlso (CountryLookup.Rebars(i_Reinf).Diameter >= dMinDiam And CountryLookup.Rebars(i_Reinf).Diameter <= dMaxDiam) AndAlso (CountryLookup.Rebars(i_Reinf).Diameter >= dMinBarDiameter And CountryLookup.Rebars(i_Reinf).Diameter <= dMaxBarDiameter) Then
                        nGoodReinf += 1
                        ' The comparison is strict, so when two bars share the smallest diameter
                        ' the one earlier in the catalogue is kept.
                        If CountryLookup.Rebars(i_Reinf).Diameter < dMinRebarBot Then
                            dMinRebarBot = CountryLookup.Rebars(i_Reinf).Diameter
                            iMinRebarBot = i_Reinf
                        End If
                    End If
                Next
            Else
                For iReinfAlt = 0 To CountryLookup.Rebars().GetUpperBound(0)
                    If (CountryLookup.Rebars(iReinfAlt).Standard = eMinStandartBar Or eMinStandartBar = 0 Or Math.Min(CountryLookup.Rebars(iReinfAlt).Standard, eMinStandartBar) = BinaryResources.GetInt(3)) AndAlso (CountryLookup.Rebars(iReinfAlt).Diameter >= dMinBarDiameter And CountryLookup.Rebars(iReinfAlt).Diameter <= dMaxBarDiameter) Then
                        nGoodReinf += 1
                        If CountryLookup.Rebars(iReinfAlt).Diameter < dMinRebarBot Then
                            dMinRebarBot = CountryLookup.Rebars(iReinfAlt).Diameter
                            iMinRebarBot = iReinfAlt
                        End If
                    End If
                Next
            End If

            ' With no qualifying bar, nothing is computed and the caller's section is returned
            ' untouched with False.
            If nGoodReinf >= 0 Then
                UpperBoundIndes = cLoads.GetUpperBound(0)
                ' Trial designs run on a copy so that the caller's section changes only after the
                ' user picks an option in the dialog.
                SectionCopy = New SectionModule.ConcreteSection(0)
                Conc.Copy(SectionCopy)
                ' Both layers of the copy get the thinnest qualifying bar, so every required-area
                ' calculation below assumes that bar size.
                SectionCopy.RSbot(0).Bar.SteelArea = CountryLookup.Rebars(iMinRebarBot).SteelArea
                SectionCopy.RSbot(0).Bar.Diameter = CountryLookup.Rebars(iMinRebarBot).Diameter
                SectionCopy.RSbot(0).Bar.Name = CountryLookup.Rebars(iMinRebarBot).Name
                SectionCopy.RStop(0).Bar.SteelArea = CountryLookup.Rebars(iMinRebarBot).SteelArea
                SectionCopy.RStop(0).Bar.Diameter = CountryLookup.Rebars(iMinRebarBot).Diameter
                SectionCopy.RStop(0).Bar.Name = CountryLookup.Rebars(iMinRebarBot).Name

                ' When this flag is off, dSelfWeightMoment keeps its default of zero and the load
                ' moments are used alone.
                If bNeedisHorizbots Then
                    ' The slab weight from W_Slab is multiplied by hf raised to a stored exponent
                    ' and divided by a stored constant. The result is added to each case's moment
                    ' magnitude.
                    dSelfWeightMoment = SlabDesign.W_Slab(Conc, concreteSec.UnitSystem, concreteSec, P_pointsBot(Conc.ConcMatIndex).UnitWeight) * Math.Pow(hf, BinaryResources.GetDouble(DepthDivisor)) / BinaryResources.GetDouble(93)
                End If

                ' Mono reinforcement resets i_Reinf and raises iMinTopAst to at least a stored
                ' count.
                If MonoReinforcement Then
                    i_Reinf = 0
                    iMinTopAst = Math.Max(iMinTopAst, BinaryResources.GetInt(IndexSeventeen))
                End If

                ' Sections of this stored type are designed as one reinforcement set. Every case
                ' is checked together, and only the top layer is offered and written back.
                If Conc.Type = BinaryResources.GetInt(IndexFifteen) Then
                    Dim bAllOk As Boolean = True
                    For iCase = 0 To UpperBoundIndes
                        R = New FormulaFormatting.FractionBuilder()
                        Reqd_Ab = New SectionXmlHelper.ElementForces()
                        ' The sign of the moment is dropped here: each case uses its magnitude
                        ' plus self-weight, scaled by that case's factor. The axial force is
                        ' scaled by the same factor.
                        Reqd_Ab.Mxx = (Math.Abs(cLoads(iCase).MomentX) + dSelfWeightMoment) * bHorizBotsFactor(iCase)
                        Reqd_Ab.AxialForce = cLoads(iCase).AxialForce * bHorizBotsFactor(iCase)

                        ' Spacing validation is always off on this path. The called routine
                        ' returns a pass flag and writes the class string and required area into
                        ' this case's slots.
                        bStressOk1(iCase) = ConcreteSectionDirect_Calculate_As_req(SectionCopy, LoadCaseString(iCase), concreteSec, SlabDesign.MaterialCodes(ConcLawIndex), Reqd_Ab, R, bUseRebarFromListOnly, True, cls1(iCase), As_req1(iCase), ConcLawIndex, P_pointsTop, P_pointsBot, concreteSec, False, BinaryResources.GetDouble(3), False)

                        ' One failing case blocks the dialog for the whole section, but the
                        ' remaining cases are still computed.
                        If Not bStressOk1(iCase) Then
                            bAllOk = False
                        Else
                            ' Keeps the envelope, meaning the largest required area over the
                            ' passing cases; for example, areas 3.2, 5.1 and 4.0 give 5.1.
                            ' dFinalAreq starts from the Double default of zero.
                            dFinalAreq = Math.Max(dFinalAreq, As_req1(iCase))
                        End If
                    Next

                    If bAllOk Then
                        ' Passing True selects the branch that filters only on the
                        ' dMinBarDiameter/dMaxBarDiameter range and enforces a minimum count of
                        ' the stored value. Because nMax is -1, no upper cap on the bar count
                        ' applies.
                        ReturnRequiredBarsAreaList(dFinalAreq, True, eMinStandartBar, dMinDiam, dMaxDiam, dMinBarDiameter, dMaxBarDiameter, rebAreasTop, barIndexesTop, numOfBarsTop, BinaryResources.GetInt(IndexSeventeen), bUseImposedRebarList, iMaxCoverBar, -1, True)
                        ' Orders the candidates by provided area, smallest first, and trims the
                        ' list to the stored maximum number of options.
                        SortReinforcementOptionsList(barIndexesTop, rebAreasTop, numOfBarsTop, BinaryResources.GetInt(IndexTwentyOne))
                        GenerateReinforcementOptionStrings(rebAreasTop, numOfBarsTop, barIndexesTop, concreteSec, optionsTop)

                        Dim sCaption As String = TextDecoder.Decode("", 57559)
                        Dim sTitle As String = TextDecoder.Decode("", 59023)
                        ' The dialog's MyVAL is the index into the sorted lists. A negative value
                        ' means nothing was chosen, and the section is then left as it was.
                        Dim iChoice As Integer = New HelixPile.FRM_OptimizeSlabsSelect(optionsTop, sCaption, sTitle).MyVAL

                        ' The choice is written into the caller's Conc, which is passed ByRef, not
                        ' into SectionCopy. Position2 receives the bar count of the chosen option.
                        If iChoice >= 0 Then
                            Conc.RStop(0).Bar.SteelArea = CountryLookup.Rebars(barIndexesTop(iChoice)).SteelArea
                            Conc.RStop(0).Bar.Diameter = CountryLookup.Rebars(barIndexesTop(iChoice)).Diameter
                            Conc.RStop(0).Bar.Name = CountryLookup.Rebars(barIndexesTop(iChoice)).Name
                            Conc.RStop(0).Bar.Standard = CountryLookup.Rebars(barIndexesTop(iChoice)).Standard
                            Conc.RStop(0).Position2 = numOfBarsTop(iChoice)
                            bGoodOptimization = True
                        End If
                    End If
                Else
                    ' Other section types split the cases into two groups by the sign of the
                    ' moment. Each group is designed separately and gets its own option list.
                    Dim bTopOk As Boolean = True
                    Dim bBotOk As Boolean = True
                    Dim bHasTopCases As Boolean = False
                    Dim bHasBotCases As Boolean = False
                    ' The width used to judge bar spacing is the flange width. For section type 1
                    ' and one stored type code, the bottom width switches to the web thickness.
                    Dim dSecDimTop As Double = SectionCopy.FlangeWidth
                    Dim dSecDimBot As Double = dSecDimTop

                    Select Case SectionCopy.Type
                        Case 1, BinaryResources.GetInt(2)
                            dSecDimBot = SectionCopy.WebThickness
                    End Select

                    For iCase = 0 To UpperBoundIndes
                        R = New FormulaFormatting.FractionBuilder()
                        Reqd_Ab = New SectionXmlHelper.ElementForces()

                        ' Cases with a moment below the stored threshold go to the top group, and
                        ' all others go to the bottom group. Both groups use the same
                        ' magnitude-plus-self-weight demand.
                        If cLoads(iCase).MomentX < BinaryResources.GetDouble(8) Then
                            Reqd_Ab.Mxx = (Math.Abs(cLoads(iCase).MomentX) + dSelfWeightMoment) * bHorizBotsFactor(iCase)
                            Reqd_Ab.AxialForce = cLoads(iCase).AxialForce * bHorizBotsFactor(iCase)

                            ' Unlike the single-set path, the caller's doValidateSpacing flag is
                            ' forwarded here.
                            bStressOk1(iCase) = ConcreteSectionDirect_Calculate_As_req(SectionCopy, LoadCaseString(iCase), concreteSec, SlabDesign.MaterialCodes(ConcLawIndex), Reqd_Ab, R, bUseRebarFromListOnly, True, cls1(iCase), As_req1(iCase), ConcLawIndex, P_pointsTop, P_pointsBot, concreteSec, doValidateSpacing, BinaryResources.GetDouble(3), False)
                            bHasTopCases = True

                            ' A failing case clears bTopOk, while dFinalAtopreq keeps the envelope
                            ' of the passing top cases only.
                            If Not bStressOk1(iCase) Then
                                bTopOk = False
                            Else
                                dFinalAtopreq = Math.Max(dFinalAtopreq, As_req1(iCase))
                            End If
                        Else
                            Reqd_Ab.Mxx = (Math.Abs(cLoads(iCase).MomentX) + dSelfWeightMoment) * bHorizBotsFactor(iCase)
                            Reqd_Ab.AxialForce = cLoads(iCase).AxialForce * bHorizBotsFactor(iCase)

                            bStressOk2(iCase) = ConcreteSectionDirect_Calculate_As_req(SectionCopy, LoadCaseString(iCase), concreteSec, SlabDesign.MaterialCodes(ConcLawIndex), Reqd_Ab, R, bUseRebarFromListOnly, True, cls2(iCase), As_req2(iCase), ConcLawIndex, P_pointsTop, P_pointsBot, concreteSec, doValidateSpacing, BinaryResources.GetDouble(3), False)
                            bHasBotCases = True

                            ' The same rule holds for the bottom group: a failure clears bBotOk,
                            ' and only passing cases feed dFinalAbotreq.
                            If Not bStressOk2(iCase) Then
                                bBotOk = False
                            Else
                                dFinalAbotreq = Math.Max(dFinalAbotreq, As_req2(iCase))
                            End If
                        End If
                    Next

                    ' The method proceeds when at least one side passed all its cases. A side that
                    ' had a failing case still gets a list, built from the largest area among its
                    ' passing cases.
                    If Not (bBotOk = False And bTopOk = False) Then
                        If bHasTopCases Then
                            ' Passing False takes the branch that applies the spacing limits.
                            ' Spacing is judged across dSecDimTop.
                            ReturnRequiredBarsAreaListWithMinMaxSpacing(dFinalAtopreq, False, eMinStandartBar, dMinDiam, dMaxDiam, dMinBarDiameter, dMaxBarDiameter, rebAreasTop, barIndexesTop, numOfBarsTop, BinaryResources.GetInt(IndexSeventeen), bUseImposedRebarList, iMaxCoverBar, minSpacingFactor, maxSpacingFactor, dSecDimTop)
                        Else
                            ' With no top case, the top layer is still designed for a nominal
                            ' moment. That moment is a stored value times case 0's factor, paired
                            ' with case 0's axial force.
                            iCase = 0
                            Reqd_Ab.Mxx = BinaryResources.GetDouble(DepthDivisor) * bHorizBotsFactor(iCase)
                            Reqd_Ab.AxialForce = cLoads(iCase).AxialForce * bHorizBotsFactor(iCase)

                            bStressOk1(iCase) = ConcreteSectionDirect_Calculate_As_req(SectionCopy, LoadCaseString(iCase), concreteSec, SlabDesign.MaterialCodes(ConcLawIndex), Reqd_Ab, R, bUseRebarFromListOnly, True, cls1(iCase), As_req1(iCase), ConcLawIndex, P_pointsTop, P_pointsBot, concreteSec, doValidateSpacing, BinaryResources.GetDouble(3), False)

                            If Not bStressOk1(iCase) Then
                                bTopOk = False
                            Else
                                dFinalAtopreq = Math.Max(dFinalAtopreq, As_req1(iCase))
                            End If

                            ' If even the nominal top design fails, the method returns at once
                            ' without showing a dialog. bGoodOptimization is still False at this
                            ' point.
                            If Not bTopOk Then
                                Return bGoodOptimization
                            End If

                            ReturnRequiredBarsAreaListWithMinMaxSpacing(dFinalAtopreq, False, eMinStandartBar, dMinDiam, dMaxDiam, dMinBarDiameter, dMaxBarDiameter, rebAreasTop, barIndexesTop, numOfBarsTop, BinaryResources.GetInt(IndexSeventeen), bUseImposedRebarList, iMaxCoverBar, minSpacingFactor, maxSpacingFactor, dSecDimTop)
                        End If

                        ' The bottom list is judged for spacing across dSecDimBot, which is the
                        ' web thickness for the section types selected above.
                        If bHasBotCases Then
                            ReturnRequiredBarsAreaListWithMinMaxSpacing(dFinalAbotreq, False, eMinStandartBar, dMinDiam, dMaxDiam, dMinBarDiameter, dMaxBarDiameter, rebAreasBot, barIndexesBot, numOfBarsBot, BinaryResources.GetInt(IndexSeventeen), bUseImposedRebarList, iMaxCoverBar, minSpacingFactor, maxSpacingFactor, dSecDimBot)
                        Else
                            ' This is the nominal-moment fallback for a side with no cases, taken
                            ' from case 0 as for the top layer. It passes False where the other
                            ' calls pass True in the same argument position.
                            iCase = 0
                            Reqd_Ab.Mxx = BinaryResources.GetDouble(DepthDivisor) * bHorizBotsFactor(iCase)
                            Reqd_Ab.AxialForce = cLoads(iCase).AxialForce * bHorizBotsFactor(iCase)

                            bStressOk2(iCase) = ConcreteSectionDirect_Calculate_As_req(SectionCopy, LoadCaseString(iCase), concreteSec, SlabDesign.MaterialCodes(ConcLawIndex), Reqd_Ab, R, bUseRebarFromListOnly, False, cls2(iCase), As_req2(iCase), ConcLawIndex, P_pointsTop, P_pointsBot, concreteSec, doValidateSpacing, BinaryResources.GetDouble(3), False)

                            If Not bStressOk2(iCase) Then
                                bBotOk = False
                            Else
                                dFinalAbotreq = Math.Max(dFinalAbotreq, As_req2(iCase))
                            End If

                            ' A failing nominal bottom design likewise returns before any dialog
                            ' or change to Conc.
                            If Not bBotOk Then
                                Return bGoodOptimization
                            End If

                            ReturnRequiredBarsAreaListWithMinMaxSpacing(dFinalAbotreq, False, eMinStandartBar, dMinDiam, dMaxDiam, dMinBarDiameter, dMaxBarDiameter, rebAreasBot, barIndexesBot, numOfBarsBot, BinaryResources.GetInt(IndexSeventeen), bUseImposedRebarList, iMaxCoverBar, minSpacingFactor, maxSpacingFactor, dSecDimBot)
                        End If

                        ' Both lists are sorted and trimmed before labels are built, so a dialog
                        ' index matches the same position in barIndexes and numOfBars.
                        SortReinforcementOptionsList(barIndexesTop, rebAreasTop, numOfBarsTop, BinaryResources.GetInt(IndexTwentyOne))
                        SortReinforcementOptionsList(barIndexesBot, rebAreasBot, numOfBarsBot, BinaryResources.GetInt(IndexTwentyOne))
                        GenerateReinforcementOptionStrings(rebAreasTop, numOfBarsTop, barIndexesTop, concreteSec, optionsTop)
                        GenerateReinforcementOptionStrings(rebAreasBot, numOfBarsBot, barIndexesBot, concreteSec, optionsBot)

                        ' The flange width is rounded to concreteSec.Alignment decimals and
                        ' followed by concreteSec.Finish. It is then shown in the dialog title
                        ' together with sTitleSuffix.
                        Dim sWidth As String = CStr(Math.Round(SectionCopy.FlangeWidth, concreteSec.Alignment)) & concreteSec.Finish
                        Dim sTitle As String = TextDecoder.Decode("", 57820) & sWidth & sTitleSuffix
                        Dim sTopCaption As String = TextDecoder.Decode("", 57470)
                        Dim sBotCaption As String = TextDecoder.Decode("", 57850)
                        ' One dialog offers both lists: MyVAL holds the top choice and MyVAL2 the
                        ' bottom choice.
                        Dim frmSelect As New HelixPile.FRM_OptimizeSlabsSelect(optionsTop, sTitle, sTopCaption, 0, optionsBot, sBotCaption, 0)
                        Dim iChoiceTop As Integer = frmSelect.MyVAL
                        Dim iChoiceBot As Integer = frmSelect.MyVAL2

                        ' Each side is applied independently. A single chosen side is enough to
                        ' make the method return True.
                        If iChoiceTop >= 0 Then
                            Conc.RStop(0).Bar.SteelArea = CountryLookup.Rebars(barIndexesTop(iChoiceTop)).SteelArea
                            Conc.RStop(0).Bar.Diameter = CountryLookup.Rebars(barIndexesTop(iChoiceTop)).Diameter
                            Conc.RStop(0).Bar.Name = CountryLookup.Rebars(barIndexesTop(iChoiceTop)).Name
                            Conc.RStop(0).Bar.Standard = CountryLookup.Rebars(barIndexesTop(iChoiceTop)).Standard
                            Conc.RStop(0).Position2 = numOfBarsTop(iChoiceTop)
                            bGoodOptimization = True
                        End If

                        If iChoiceBot >= 0 Then
                            Conc.RSbot(0).Bar.SteelArea = CountryLookup.Rebars(barIndexesBot(iChoiceBot)).SteelArea
                            Conc.RSbot(0).Bar.Diameter = CountryLookup.Rebars(barIndexesBot(iChoiceBot)).Diameter
                            Conc.RSbot(0).Bar.Name = CountryLookup.Rebars(barIndexesBot(iChoiceBot)).Name
                            Conc.RSbot(0).Bar.Standard = CountryLookup.Rebars(barIndexesBot(iChoiceBot)).Standard
                            Conc.RSbot(0).Position2 = numOfBarsBot(iChoiceBot)
                            bGoodOptimization = True
                        End If
                    End If
                End If
            End If

            ' The result is True only when the user chose at least one option and Conc was
            ' updated.
            Return bGoodOptimization
        End Function

#End Region

        ''' <summary>
        ''' Fills three parallel arrays with one entry per qualifying catalogue bar: the bar index,
        ''' the bar count and the provided area. Non-negative nMax drops any bar needing more than
        ''' nMax bars. If no bar qualifies, the arrays are not assigned and keep whatever the caller
        ''' passed in.
        ''' </summary>
        Public Sub ReturnRequiredBarsAreaList(ByRef Ast_req As Double, ByRef bDoTopreq As Boolean, ByRef sStandardDefault As Integer, ByRef dMinDiamPrimary As Double, ByRef dMaxDiamPrimary As Double, ByRef dMinRebar As Double, ByRef dMaxRebar As Double, ByRef rebAreas As Double(), ByRef barIndexes As Integer(), ByRef numOfbars As Integer(), ByRef Nbarsy As Integer, ByRef bUseCoverBar As Boolean, ByRef iMaxCoverBar As Integer, Optional ByVal nMax As Integer = -1, Optional ByVal FromPrimary As Boolean = True)
            Dim nBars As Integer
            Dim i As Integer
            Dim Nbar As Integer = -1
            ' A negative nMax, which is the default, means no cap on the bar count.
            If nMax < 0 Then
                ' With bDoTopreq False, a bar must fit both diameter ranges and may be raised to
                ' iMaxCoverBar bars. With True, only dMinRebar/dMaxRebar apply, and the count is
                ' raised to at least Nbarsy.
                If Not bDoTopreq Then

                    For i = 0 To CountryLookup.Rebars().GetUpperBound(0)

                        ' In this branch tension bars are skipped and the scan continues.
                        If FromPrimary AndAlso CountryLookup.Rebars(i).IsTension Then
                            Continue For
                        End If

                        ' The third standard test reads entry nBars, which is never assigned and
                        ' so is zero, rather than entry i.
                        If sStandardDefault = 0 Or CountryLookup.Rebars(i).Standard = sStandardDefault Or Math.Min(CountryLookup.Rebars(nBars).Standard, sStandardDefault) = BinaryResources.GetInt(3) Then
                            If (CountryLookup.Rebars(i).Diameter >= dMinDiamPrimary And CountryLookup.Rebars(i).Diameter <= dMaxDiamPrimary) AndAlso (CountryLookup.Rebars(i).Diameter >= dMinRebar And CountryLookup.Rebars(i).Diameter <= dMaxRebar) Then
                                Nbar += 1

                                ' Arrays grow by one entry per accepted bar. ReDim Preserve keeps
                                ' earlier entries, so positions 0..Nbar stay aligned across the
                                ' three arrays.
                                ReDim Preserve rebAreas(Nbar)
                                ReDim Preserve barIndexes(Nbar)
                                ReDim Preserve numOfbars(Nbar)

                                barIndexes(Nbar) = i

                                ' The count comes from Return_Nbars for the required area and this
                                ' bar's area. Provided area is then count times bar area; for
                                ' example, 6 bars of 1.13 give 6.78.
                                numOfbars(Nbar) = Return_Nbars(Ast_req, CountryLookup.Rebars(i).SteelArea)
                                ' When bUseCoverBar is set, iMaxCoverBar acts as a minimum count,
                                ' not a maximum.
                                If bUseCoverBar Then
                                    numOfbars(Nbar) = Math.Max(numOfbars(Nbar), iMaxCoverBar)
                                End If
                                rebAreas(Nbar) = numOfbars(Nbar) * CountryLookup.Rebars(i).SteelArea

                            End If
                        End If
                    Next
                Else
                    For i = 0 To CountryLookup.Rebars().GetUpperBound(0)

                        ' Here the first tension bar in the catalogue ends the whole scan, keeping
                        ' only the entries collected before it.
                        If FromPrimary AndAlso CountryLookup.Rebars(i).IsTension Then
                            Exit Sub
                        End If

                        If CountryLookup.Rebars(i).Standard = sStandardDefault Or sStandardDefault = 0 Or Math.Min(CountryLookup.Rebars(i).Standard, sStandardDefault) = BinaryResources.GetInt(3) Then
                            If CountryLookup.Rebars(i).Diameter >= dMinRebar And CountryLookup.Rebars(i).Diameter <= dMaxRebar Then
                                Nbar += 1

                                ReDim Preserve rebAreas(Nbar)
                                ReDim Preserve barIndexes(Nbar)
                                ReDim Preserve numOfbars(Nbar)

                                barIndexes(Nbar) = i

                                numOfbars(Nbar) = Return_Nbars(Ast_req, CountryLookup.Rebars(i).SteelArea)
                                ' Enforces a minimum count: if Return_Nbars gives 3 and Nbarsy is
                                ' 5, the entry records 5 bars.
                                numOfbars(Nbar) = Math.Max(numOfbars(Nbar), Nbarsy)
                                rebAreas(Nbar) = numOfbars(Nbar) * CountryLookup.Rebars(i).SteelArea

                            End If
                        End If
                    Next
                End If
            Else
                ' In the capped branches the count is computed first and the bar is recorded only
                ' if the count does not exceed nMax. For example, with nMax 10 a bar needing 12 is
                ' skipped.
                Dim rebar_number As Integer
                If Not bDoTopreq Then
                    For i = 0 To CountryLookup.Rebars().GetUpperBound(0)

                        ' As in the uncapped top branch, a tension bar stops the scan here instead
                        ' of being skipped.
                        If FromPrimary AndAlso CountryLookup.Rebars(i).IsTension Then
                            Exit Sub
                        End If

                        If sStandardDefault = 0 Or CountryLookup.Rebars(i).Standard = sStandardDefault Or Math.Min(CountryLookup.Rebars(nBars).Standard, sStandardDefault) = BinaryResources.GetInt(3) Then
                            If (CountryLookup.Rebars(i).Diameter >= dMinDiamPrimary And CountryLookup.Rebars(i).Diameter <= dMaxDiamPrimary) AndAlso (CountryLookup.Rebars(i).Diameter >= dMinRebar And CountryLookup.Rebars(i).Diameter <= dMaxRebar) Then
                                rebar_number = Return_Nbars(Ast_req, CountryLookup.Rebars(i).SteelArea)
                                If bUseCoverBar Then
                                    rebar_number = Math.Max(rebar_number, iMaxCoverBar)
                                End If

                                If rebar_number <= nMax Then

                                    Nbar += 1

                                    ReDim Preserve rebAreas(Nbar)
                                    ReDim Preserve barIndexes(Nbar)
                                    ReDim Preserve numOfbars(Nbar)

                                    barIndexes(Nbar) = i

                                    numOfbars(Nbar) = rebar_number
                                    rebAreas(Nbar) = numOfbars(Nbar) * CountryLookup.Rebars(i).SteelArea

                                End If
                            End If
                        End If
                    Next
                Else
                    For i = 0 To CountryLookup.Rebars().GetUpperBound(0)

                        ' In this branch tension bars are skipped and the scan continues.
                        If FromPrimary AndAlso CountryLookup.Rebars(i).IsTension Then
                            Continue For
                        End If

                        If CountryLookup.Rebars(i).Standard = sStandardDefault Or sStandardDefault = 0 Or Math.Min(CountryLookup.Rebars(i).Standard, sStandardDefault) = BinaryResources.GetInt(3) Then
                            If CountryLookup.Rebars(i).Diameter >= dMinRebar And CountryLookup.Rebars(i).Diameter <= dMaxRebar Then
                                rebar_number = Return_Nbars(Ast_req, CountryLookup.Rebars(i).SteelArea)
                                ' The Nbarsy minimum is applied before the cap, so an Nbarsy
                                ' larger than nMax rejects every bar.
                                rebar_number = Math.Max(rebar_number, Nbarsy)
                                If rebar_number <= nMax Then

                                    Nbar += 1

                                    ReDim Preserve rebAreas(Nbar)
                                    ReDim Preserve barIndexes(Nbar)
                                    ReDim Preserve numOfbars(Nbar)

                                    barIndexes(Nbar) = i

                                    numOfbars(Nbar) = rebar_number
                                    rebAreas(Nbar) = numOfbars(Nbar) * CountryLookup.Rebars(i).SteelArea

                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same candidate list as ReturnRequiredBarsAreaList, but without a tension-bar filter or
        ''' count cap. In the bDoTopreq False branch it also rejects bars whose spacing across
        ''' sectionDim falls outside minSpacing/maxSpacing.
        ''' </summary>
        Public Sub ReturnRequiredBarsAreaListWithMinMaxSpacing(ByRef Ast_req As Double, ByRef bDoTopreq As Boolean, ByRef sStandardDefault As Integer, ByRef dMinDiamPrimary As Double, ByRef dMaxDiamPrimary As Double, ByRef dMinRebar As Double, ByRef dMaxRebar As Double, ByRef rebAreas As Double(), ByRef barIndexes As Integer(), ByRef numOfbars As Integer(), ByRef Nbarsy As Integer, ByRef bUseCoverBar As Boolean, ByRef iMaxCoverBar As Integer, Optional ByVal minSpacing As Double = -1, Optional ByVal maxSpacing As Double = -1, Optional ByRef sectionDim As Double = -1)
            Dim nBars As Integer
            Dim i As Integer
            Dim Nbar As Integer = -1
            ' Only the False branch applies the spacing limits. Every caller in this file passes
            ' False.
            If Not bDoTopreq Then

                For i = 0 To CountryLookup.Rebars().GetUpperBound(0)

                    If sStandardDefault = 0 Or CountryLookup.Rebars(i).Standard = sStandardDefault Or Math.Min(CountryLookup.Rebars(nBars).Standard, sStandardDefault) = BinaryResources.GetInt(3) Then
                        If (CountryLookup.Rebars(i).Diameter >= dMinDiamPrimary And CountryLookup.Rebars(i).Diameter <= dMaxDiamPrimary) AndAlso (CountryLookup.Rebars(i).Diameter >= dMinRebar And CountryLookup.Rebars(i).Diameter <= dMaxRebar) Then

                            Dim numBar As Integer = Return_Nbars(Ast_req, CountryLookup.Rebars(i).SteelArea)

                            If bUseCoverBar Then
                                numBar = Math.Max(numBar, iMaxCoverBar)
                            End If

                            Dim bCanAdd As Boolean = True

                            ' Spacing is taken as sectionDim divided by the bar count. For
                            ' example, sectionDim 100 with 8 bars gives 12.5, which a minSpacing
                            ' of 15 rejects. Each limit is checked only when both it and
                            ' sectionDim exceed the stored threshold.
                            If ((minSpacing > BinaryResources.GetDouble(8)) And (sectionDim > BinaryResources.GetDouble(8))) Then
                                If (sectionDim / numBar < minSpacing) Then
                                    bCanAdd = False
                                End If
                            End If

                            ' With the same figures, a maxSpacing of 10 also rejects 12.5, so the
                            ' two limits together keep counts in a band.
                            If ((maxSpacing > BinaryResources.GetDouble(8)) And (sectionDim > BinaryResources.GetDouble(8))) Then
                                If (sectionDim / numBar > maxSpacing) Then
                                    bCanAdd = False
                                End If
                            End If

                            ' The count and area are recorded only for bars that passed both
                            ' spacing checks, keeping the three arrays aligned.
                            If bCanAdd Then
                                Nbar += 1

                                ReDim Preserve rebAreas(Nbar)
                                ReDim Preserve barIndexes(Nbar)
                                ReDim Preserve numOfbars(Nbar)

                                barIndexes(Nbar) = i

                                numOfbars(Nbar) = numBar
                                rebAreas(Nbar) = numOfbars(Nbar) * CountryLookup.Rebars(i).SteelArea
                            End If

                        End If
                    End If
                Next
            Else
                ' The True branch has no spacing or cover-bar handling. It filters on
                ' dMinRebar/dMaxRebar and enforces at least Nbarsy bars.
                For i = 0 To CountryLookup.Rebars().GetUpperBound(0)

                    If CountryLookup.Rebars(i).Standard = sStandardDefault Or sStandardDefault = 0 Or Math.Min(CountryLookup.Rebars(i).Standard, sStandardDefault) = BinaryResources.GetInt(3) Then
                        If CountryLookup.Rebars(i).Diameter >= dMinRebar And CountryLookup.Rebars(i).Diameter <= dMaxRebar Then

                            Nbar += 1

                            ReDim Preserve rebAreas(Nbar)
                            ReDim Preserve barIndexes(Nbar)
                            ReDim Preserve numOfbars(Nbar)

                            barIndexes(Nbar) = i

                            numOfbars(Nbar) = Return_Nbars(Ast_req, CountryLookup.Rebars(i).SteelArea)
                            numOfbars(Nbar) = Math.Max(numOfbars(Nbar), Nbarsy)
                            rebAreas(Nbar) = numOfbars(Nbar) * CountryLookup.Rebars(i).SteelArea

                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Sorts the three parallel arrays together, smallest provided area first, and then trims
        ''' them to at most nMaxOptions + 1 entries.
        ''' </summary>
        Public Sub SortReinforcementOptionsList(ByRef inBarIndexes As Integer(), ByRef inRebAreas As Double(), ByRef inNumOfBars As Integer(), ByRef nMaxOptions As Integer)
            'Sort Canditate Rebars

            Dim NReb As Integer = inRebAreas.GetUpperBound(0)
            Dim I As Integer
            Dim J As Integer
            ' The Integer is used as a condition, so a single-entry list (upper bound 0) is left
            ' unsorted and untrimmed.
            If NReb Then
                For J = 0 To NReb - 1
                    For I = J + 1 To NReb
                        ' This is an exchange sort: every later entry is compared with position J
                        ' and swapped if smaller, so position J ends with the smallest remaining
                        ' area. The bar index and count arrays are swapped in step so each entry
                        ' stays together.
                        If inRebAreas(I) < inRebAreas(J) Then
                            GeometryHelpers.SwapValues(inRebAreas(I), inRebAreas(J))
                            GeometryHelpers.SwapValues(inBarIndexes(I), inBarIndexes(J))
                            GeometryHelpers.SwapValues(inNumOfBars(I), inNumOfBars(J))
                        End If
                    Next I
                Next J
                ' This keeps the smallest areas. For example, 15 options (upper bound 14) with
                ' nMaxOptions 9 are cut to the first 10.
                If NReb > nMaxOptions Then
                    ReDim Preserve inRebAreas(nMaxOptions)
                    ReDim Preserve inBarIndexes(nMaxOptions)
                    ReDim Preserve inNumOfBars(nMaxOptions)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds one display label per option, in the same order as the sorted arrays, so a dialog
        ''' index maps straight back to barIndexes and numOfBars.
        ''' </summary>
        Public Sub GenerateReinforcementOptionStrings(ByRef inRebAreas As Double(), ByRef inNumOfBars As Integer(), ByRef inBarIndexes As Integer(), ByRef unitSystem As ProjectInfoHelper.ProjectInfo2, ByRef outStringNames As String())
            Dim nOptions As Integer = inRebAreas.GetUpperBound(0)
            ' ReDim without Preserve replaces any earlier contents of outStringNames with a fresh
            ' array sized to the option count.
            ReDim outStringNames(nOptions)
            For opt As Integer = 0 To nOptions
                ' Each label is formed from the option's provided area, its bar count, the
                ' catalogue bar at the stored index, and the project settings passed as
                ' unitSystem.
                outStringNames(opt) = GenerateSimpleReinformentOptionString(inRebAreas(opt), inNumOfBars(opt), CountryLookup.Rebars(inBarIndexes(opt)), unitSystem)
            Next
        End Sub

    End Class

End Module
