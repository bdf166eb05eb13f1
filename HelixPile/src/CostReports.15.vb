' Computes material quantities and costs for the supports (struts, walers and slabs) and for
' excavation at a given construction stage, and writes them into numbered Factor fields of a
' CostResult. Strut and slab routines count how often each support is installed up to the stage by
' counting inactive-to-active switches in its IsActive array; material and installation costs are
' then priced from the CostInputs rates. The waler-beam routines add to Factor68–Factor73 with +=,
' so the caller must reset those fields before calling them, and Calculate_WaleCost reads the
' Factor71 quantity that the waler routines produce. Calc_Exc_COST gets volumes from
' Calc_Exc_Quantities and prices them through COST_ExcavationAddToStageCost. It then adds the
' totals carried in ExcSoil_List(k).PileLayerData to give cumulative figures.
Option Strict Off
Option Explicit On

Partial Module CostReports
    '#####################################################################
    '######################STRUTS QUANTITIES##############################
    '#####################################################################
    Public Sub Calculate_StrutCost_SumStrutQuantities(ByRef safety_factor_struts As Double, ByRef safety_factor_other As Double,
                                                      ByVal nstg As Integer, ByRef STR_QT As CostResult, ByRef CST_FAC As CostInputs,
                                                      ByRef StrutList As List(Of SoilReinforcement.Support), ByRef BeamsList As List(Of StrutFunctions.StrutSection),
                                                      ByRef StageList As ProjectInfoHelper.ProjectInfo2, ByRef Database As CountryLookup.ProjectModel)
        'THIS FUNCTION SUMS THE DIFFERENT MATERIALS ASSOCIATED WITH THE STRUTS OVER THE DIFFERENT CONSTRUCTION STAGES

        'Summation of all strut quantities (weights)

        Dim Weight_tot As Double
        ' Weight_tot collects the masses of section type 0 struts and Weight_rev_tot those of type
        ' 2 struts; they are reported separately as Factor56 and Factor57.
        Dim Weight_rev_tot As Double

        ' Material and installation sums are kept apart because each is multiplied by a different
        ' safety factor at the end.
        Dim Cm_STR_tot As Double
        Dim Mcrev_STR_tot As Double

        ' An empty strut list returns without touching STR_QT, so whatever values it already held
        ' are kept.
        If StrutList.Count = 0 Then Exit Sub
        Dim j As Integer 'stage index
        Dim istr As Integer
        Dim isa As Integer

        Dim Weight As Double

        Dim Mc As Double

        ' These two lines run before the Try, so a UnitSystem value that does not index
        ' MaterialTable (it is used 1-based) throws out of the method instead of zeroing the
        ' results.
        Dim Density As Double = BinaryResources.GetDouble(387)
        ' StressRatio rescales the yield-strength threshold used below from the first material
        ' table's units to the project's units; UnitSystem 1 uses ratio 1.0 and the other Density.
        Dim StressRatio As Double = UnitConversions.MaterialTable(0).E / UnitConversions.MaterialTable(StageList.UnitSystem - 1).E

        If StageList.UnitSystem = 1 Then
            Density = BinaryResources.GetDouble(388)
            StressRatio = 1.0
        End If


        ' Any failure inside, such as an IsActive index beyond its array or a bad BeamsList index,
        ' sends control to the Catch, which zeroes all five result fields.
        Try
            'if there are no active stages the quantities and costs are zero
            Dim nStr As Integer = StrutList.Count - 1
            ' The stage bound is taken from the first strut only, so every strut is assumed to
            ' have an IsActive array at least as long, and nstg must not exceed it.
            Dim nStgMax As Integer = StrutList(0).IsActive.GetUpperBound(0)
            ' StageCount(i) is the number of installations of strut i in stages 0..nstg: one if
            ' active at stage 0, plus one for each stage that is active after an inactive one.
            ' Example: IsActive F,T,T,F,T with nstg 4 gives switches at stages 1 and 4, so
            ' StageCount is 2.
            Dim StageCount(nStr) As Integer
            For istr = 0 To nStr
                ' Only Type 0 and Type 3 supports count as struts here; Type 2 supports are priced
                ' in CostCalc_Slabs, and every other type gets zero.
                If StrutList(istr).Type = 0 Or StrutList(istr).Type = 3 Then
                    ' When nstg is 0 or the array has a single stage, only stage 0 is checked,
                    ' which gives a count of 0 or 1.
                    If nStgMax > 0 And nstg > 0 Then 'If there are at least 2 stages and the requested stage is not the first one
                        If StrutList(istr).IsActive(0) = True Then StageCount(istr) = 1
                        For j = 1 To nstg
                            If StrutList(istr).IsActive(j) = True And StrutList(istr).IsActive(j - 1) = False Then StageCount(istr) += 1
                        Next
                    Else 'if there is only one stage
                        If StrutList(istr).IsActive(0) = True Then StageCount(istr) = 1
                    End If
                Else
                    StageCount(istr) = 0
                End If
            Next
            ' The mass is stored once per strut, whatever its StageCount. Installation cost below
            ' multiplies by the count, but material cost does not.
            Dim ThisStrutMass(nStr) As Double ' in kg
            For isa = 0 To nStr
                If StageCount(isa) > 0 Then
                    ' Only section types 0 and 2 are handled; any other type leaves its mass at
                    ' zero, and later its costs too.
                    Select Case StrutList(isa).StrutSectionType
                        Case 0
                            ' Mass = Lfree × area × Span² × Density, doubled for double members,
                            ' then divided by Spacing. Example: Lfree 10, A 0.01, Span 1, Spacing
                            ' 2 gives 0.05 × Density.
                            Weight = StrutList(isa).Lfree * BeamsList(StrutList(isa).Index).BeamData.A * Math.Pow(StageList.Span, 2) * Density
                            If BeamsList(StrutList(isa).Index).IsDoubleMember Then Weight *= 2

                            ThisStrutMass(isa) = Weight / StrutList(isa).Spacing 'in kg

                            Weight_tot += ThisStrutMass(isa)
                        Case 2
                            ' Type 2 takes a weight per length from the stiffener record in
                            ' Database and multiplies it by Lfree; no Span scaling and no doubling
                            ' apply.
                            Weight = Database.Stiffeners(StrutList(isa).Index).GetWeight(Database.StructuralMaterials, Database.GeneralInfo) * StrutList(isa).Lfree
                            ThisStrutMass(isa) = Weight / StrutList(isa).Spacing

                            Weight_rev_tot += ThisStrutMass(isa)
                    End Select
                End If
            Next
            ' Per-strut masses, and so all costs, are scaled by Exc_Lsup, while the reported
            ' weight totals are scaled by Exc_L; the two factors are applied to different outputs.
            If CST_FAC.Use_Length Then
                For istr = 0 To nStr
                    If StageCount(istr) > 0 Then
                        ThisStrutMass(istr) *= CST_FAC.Exc_Lsup
                    End If
                Next

                Weight_tot *= CST_FAC.Exc_L
                Weight_rev_tot *= CST_FAC.Exc_L
            End If
            ' Per-strut material and installation costs, kept per strut because the rate and the
            ' StageCount multiplier depend on each strut.
            Dim ThisStrutCosts_mat_rev(nStr) As Double 'in $
            Dim ThisStrutCosts_INST_rev(nStr) As Double 'in $

            For istr = 0 To nStr
                If StageCount(istr) > 0 Then
                    Select Case StrutList(istr).StrutSectionType
                        Case 0
                            ' The rate depends on yield strength: below the threshold (scaled by
                            ' StressRatio) StrutRateA applies, otherwise StrutRateB, so a value
                            ' exactly at the threshold takes rate B.
                            If BeamsList(StrutList(istr).Index).BeamData.Fy < BinaryResources.GetDouble(651) * StressRatio Then
                                Mc = CST_FAC.C_STR.StrutRateA '[$/kg]
                            Else
                                Mc = CST_FAC.C_STR.StrutRateB '[$/kg]
                            End If
                            ' Material is charged once, but installation is multiplied by
                            ' StageCount. A strut installed twice therefore pays installation
                            ' twice and material once.
                            ThisStrutCosts_mat_rev(istr) = ThisStrutMass(istr) * Mc

                            'Installation Cost
                            ThisStrutCosts_INST_rev(istr) = ThisStrutMass(istr) * CST_FAC.C_STR.INST * StageCount(istr)

                        ' Type 2 struts are priced with the wall lagging material and installation
                        ' rates rather than the strut rates.
                        Case 2 'sheet pile

                            ThisStrutCosts_mat_rev(istr) = ThisStrutMass(istr) * CST_FAC.C_WALL.SP_Lagging_M

                            'Installation Cost
                            ThisStrutCosts_INST_rev(istr) = ThisStrutMass(istr) * CST_FAC.C_WALL.SP_Lagging_I * StageCount(istr)

                    End Select

                    ' Only struts with a positive StageCount reach here, so inactive struts add
                    ' nothing to either cost sum.
                    Cm_STR_tot += ThisStrutCosts_mat_rev(istr)
                    Mcrev_STR_tot += ThisStrutCosts_INST_rev(istr)
                End If
            Next

            ' Reported weights are the Exc_L-scaled totals and do not include the StageCount
            ' multiplier.
            STR_QT.Factor56 = Weight_tot
            STR_QT.Factor57 = Weight_rev_tot

            'TOTAL INSTALLATION COST FOR THIS STAGE
            STR_QT.Factor54 = Mcrev_STR_tot * safety_factor_struts

            'TOTAL MATERIAL COST FOR THIS STAGE
            STR_QT.Factor55 = Cm_STR_tot * safety_factor_other

            ' Factor53 is the grand total: material cost × safety_factor_other plus installation
            ' cost × safety_factor_struts.
            STR_QT.Factor53 = STR_QT.Factor55 + STR_QT.Factor54

        Catch ex As Exception
            ' On failure every strut output is zeroed, so a partial result is never left behind.
            STR_QT.Factor56 = 0
            STR_QT.Factor57 = 0
            STR_QT.Factor54 = 0
            STR_QT.Factor55 = 0
            STR_QT.Factor53 = 0
        End Try

    End Sub

    ''' <summary>
    ''' This function calculates the total waler length over the different construction stages.
    ''' </summary>
    ''' <param name="STR_QT">Quantities and costs of the supports.</param>
    ''' <param name="CST_FAC">Factors to calculate the material quantities and costs.</param>
    ''' <param name="nstg">Current construction stage number.</param>
    Public Sub Calculate_WaleQuantities(ByRef STR_QT As CostResult, ByRef CST_FAC As CostInputs, ByRef StrutList As List(Of SoilReinforcement.Support), ByRef nstg As Integer, ByRef StageList As ProjectInfoHelper.ProjectInfo2, ByRef Database As SummaryTableBuilder.DesignSection)
        'THIS FUNCTION SUMS THE WALER LENGTHS OVER THE DIFFERENT CONSTRUCTION STAGES

        Dim this_wale_length_tot As Double

        ' An empty list returns without changing Factor71 or Factor72.
        If StrutList.Count = 0 Then Exit Sub
        Dim istg As Integer 'stage index
        Dim istr As Integer

        Dim nStr As Integer
        ' unit_factor divides the summed wale length at the end; UnitSystem 1 replaces it with
        ' another value.
        Dim unit_factor As Double = BinaryResources.GetDouble(86)

        If StageList.UnitSystem = 1 Then
            unit_factor = BinaryResources.GetDouble(653)
        End If

        Try
            nStr = StrutList.Count - 1
        Catch ex As Exception
            STR_QT.Factor71 = 0
            STR_QT.Factor72 = 0
            Exit Sub
        End Try

        ' Both WaleFlag and Include must be true. Otherwise the total stays 0 and the end of the
        ' method still writes 0 into Factor71 and Factor72.
        If CST_FAC.C_WALE.WaleFlag = True And CST_FAC.C_WALE.Include = True Then

            nStr = StrutList.Count - 1
            ' Here StageCount adds up across every active stage in 0..nstg, not only at
            ' activations. Example: a support active at stages 0 to 2 with two matching
            ' Database.Beams entries and nstg 2 ends at 6.
            Dim StageCount(nStr) As Integer

            For istr = 0 To nStr
                For istg = 0 To nstg
                    ' Type 2 supports are left out, and IsActive must have an entry for each stage
                    ' up to nstg.
                    If (StrutList(istr).IsActive(istg)) And (StrutList(istr).Type = 2) = False Then
                        If Database.Beams.Count <> 0 Then
                            For iwall = 0 To Database.Beams.Count - 1
                                If Database.Beams(iwall).Supportindex = istr Then StageCount(istr) += 1
                            Next
                        Else
                            ' With no beam records the count is assigned, not added, so the last
                            ' active stage decides it: 1, or 3 when WallIndex and WallIndexEnd are
                            ' both non-negative, or 0 for a Type 0 support on a wall with WallType
                            ' 2.
                            StageCount(istr) = 1
                            If (StrutList(istr).WallIndex < 0) = False And (StrutList(istr).WallIndexEnd < 0) = False Then StageCount(istr) = 3
                            If StrutList(istr).Type = 0 Then
                                If Database.MyWall(StrutList(istr).WallIndex).WallType = 2 Then
                                    StageCount(istr) = 0
                                End If
                            End If
                        End If
                    End If
                Next
                StageCount(istr) = Math.Max(StageCount(istr), 0)
            Next

            For istr = 0 To nStr
                ' Total length = WaleRateD × sum of all counts. Example: counts 2 and 1 with
                ' WaleRateD 5 give 15 before the division by unit_factor.
                this_wale_length_tot = CST_FAC.C_WALE.WaleRateD * StageCount(istr) + this_wale_length_tot
            Next

            this_wale_length_tot /= unit_factor

            ' The length is scaled by Exc_Lsup, as are the strut masses, not by Exc_L.
            If CST_FAC.Use_Length = True Then
                this_wale_length_tot *= CST_FAC.Exc_Lsup

            End If

        End If
        ' Factor71 is overwritten here, not added to, and Factor72 is always reset to 0.
        STR_QT.Factor71 = this_wale_length_tot
        STR_QT.Factor72 = 0

    End Sub
    '#####################################################################
    '######################WALE COST ############################
    '#####################################################################
    Public Sub Calculate_WaleCost(ByRef Mcrev_STR_Mult As Double, ByRef Cm_str_Mult As Double,
                                  ByRef STR_QT As CostResult, ByRef CST_FAC As CostInputs)
        ' Prices the Factor71 quantity: installation at C_WALE.INST × Mcrev_STR_Mult, material at
        ' WaleRateB × Cm_str_Mult, and Factor68 as their sum. Factor71 must already be filled in
        ' before this call.
        STR_QT.Factor70 = STR_QT.Factor71 * CST_FAC.C_WALE.INST * Mcrev_STR_Mult
        STR_QT.Factor69 = STR_QT.Factor71 * CST_FAC.C_WALE.WaleRateB * Cm_str_Mult
        STR_QT.Factor68 = STR_QT.Factor70 + STR_QT.Factor69
    End Sub

    ''' <summary>
    ''' Adds the quantities and costs of each waler beam in CURRENT_STG once, using the routine
    ''' below, which adds into STR_QT with +=.
    ''' </summary>
    Public Sub Calculate_WaleBeamQuantitiesCosts(ByRef CURRENT_STG As SummaryTableBuilder.DesignSection, ByRef STR_QT As CostResult, ByRef CST_FAC As CostInputs, ByRef nstg As Integer, ByRef StageList As ProjectInfoHelper.ProjectInfo2, ByRef cmult As Double, ByRef hsmult As Double, ByRef Database As CountryLookup.ProjectModel)

        ' With no beams nothing is added, and STR_QT keeps its previous values.
        If CURRENT_STG.Beams.Count = 0 Then Exit Sub
        Dim istr As Integer
        Dim iSER As Integer


        'CALCULATE THE QUANTITIES AND COST OF EACH WALER ONCE, AT THE FIRST STAGE IN WHICH IT IS ACTIVE (SECOND INPUT OF THE FUNCTION IS BY REFERENCE)

        For istr = 0 To CURRENT_STG.Beams.Count - 1
            ' Exit For stops after the first active stage, so each beam is counted at most once,
            ' however many stages it spans. Beams inactive in all stages 0..nstg add nothing.
            ' Calling again without resetting STR_QT counts them twice.
            For iSER = 0 To nstg
                If CURRENT_STG.Beams(istr).IsActive(iSER) Then
                    ' Use_Length and Exc_L come from CST_FAC, so waler beams scale by Exc_L,
                    ' unlike Calculate_WaleQuantities, which uses Exc_Lsup.
                    Calculate_WaleBeamQuantitiesAndCosts(CURRENT_STG.Beams(istr), STR_QT, CST_FAC, nstg, StageList, cmult, hsmult, CST_FAC.Use_Length, CST_FAC.Exc_L, Database)
                    Exit For
                End If
            Next
        Next

    End Sub

    '#####################################################################
    '######################WALE BEAMS QUANTITIES AND COSTS####################
    '#####################################################################
    Public Sub Calculate_WaleBeamQuantitiesAndCosts(ByRef WALE As BeamDesignHelpers.LoadRecord, ByRef STR_QT As CostResult, ByRef CST_FAC As CostInputs, ByRef nstg As Integer, ByRef StageList As ProjectInfoHelper.ProjectInfo2, ByRef cmult As Double, ByRef hsmult As Double, ByRef Use_Length As Boolean, ByRef Exc_L As Double, ByRef Database As CountryLookup.ProjectModel)
        ' RevWeig starts as a steel area and becomes a weight only after the Span and SpK scaling
        ' below.
        Dim RevWeig As Double 'steel section area
        Dim ConcArea As Double 'concrete section area

        Dim CostStlInc As Double
        Dim CostConInc As Double
        Dim CostStlMat As Double
        Dim CostConMat As Double
        Dim Weight_slab As Double 'weight of the slab rebars

        ' LengthMult stays 1 unless Use_Length is set, in which case both the weight and the
        ' volume scale by Exc_L.
        Dim LengthMult As Double = 1.0
        Dim unit_coefficient As Double = 1.0
        If Use_Length Then
            LengthMult = Exc_L
        End If
        ' UnitSystem 1 replaces the steel weight factor and also sets unit_coefficient, which
        ' divides the concrete volume.
        Dim SpK As Double = BinaryResources.GetDouble(387) 'specific weight of steel
        If StageList.UnitSystem = 1 Then
            SpK = BinaryResources.GetDouble(388)
            unit_coefficient = BinaryResources.GetDouble(645)
        End If

        Dim Weight As Double
        Dim VolBm As Double
        Dim sheer4 As Double
        Dim hDam As Double

        ' Design load Type 0 is a steel beam, using its area times nBeams (at least 1) when
        ' multiple beams are used. Type 1 is a slab, using its concrete area. Any other type
        ' yields zero quantities and costs.
        Select Case Database.DesignLoads(WALE.Index).Type
            Case 0
                RevWeig = Database.DesignLoads(WALE.Index).BM.A
                If Database.DesignLoads(WALE.Index).UseMultipleBeams Then RevWeig *= Math.Max(Database.DesignLoads(WALE.Index).nBeams, 1)
            Case 1
                ConcArea = Database.DesignLoads(WALE.Index).SL.Area
        End Select

        ' Only one of the two areas is nonzero; both are scaled by Span² so the same code serves
        ' either type.
        ConcArea *= Math.Pow(StageList.Span, 2)
        RevWeig *= Math.Pow(StageList.Span, 2)
        ' Example: steel area 0.01, Span 1, LengthMult 20 gives Weight 0.2 × SpK; a slab area 0.5
        ' gives VolBm 10 / unit_coefficient.
        Weight = RevWeig * LengthMult * SpK
        VolBm = ConcArea * LengthMult / unit_coefficient

        ' These fields are added to across calls: Factor71 holds steel weight and Factor72
        ' concrete volume.
        STR_QT.Factor71 += Weight
        STR_QT.Factor72 += VolBm

        ' For slab walers the rebar weight is longitudinal bar area × Span² × LengthMult × SpK. To
        ' that is added the shear reinforcement volume, scaled by a power of Span and LengthMult
        ' and divided by hDam × Span. hDam is replaced by ShearSpacingHorizontal whenever that is
        ' positive.
        If Database.DesignLoads(WALE.Index).Type = 1 Then
            Weight_slab = SectionModule.Slab_LongArea(Database.DesignLoads(WALE.Index).SL, False) * Math.Pow(StageList.Span, 2) * LengthMult * SpK
            sheer4 = SlabReportHelpers.Slab_ShearAreaVolume(Database.DesignLoads(WALE.Index).SL, False)
            hDam = BinaryResources.GetDouble(1) * LengthMult
            If Database.DesignLoads(WALE.Index).SL.ShearSpacingHorizontal > 0 Then hDam = Database.DesignLoads(WALE.Index).SL.ShearSpacingHorizontal
            sheer4 *= Math.Pow(StageList.Span, BinaryResources.GetDouble(43)) * LengthMult / (hDam * StageList.Span)
            Weight_slab += sheer4 * SpK
            ' Factor73 collects slab rebar weight across calls.
            STR_QT.Factor73 += Weight_slab
        End If

        ' Steel walers use the wale rates. Slab walers price concrete volume and rebar weight with
        ' the C_SLB rates. Installation always takes cmult and material always takes hsmult.
        Select Case Database.DesignLoads(WALE.Index).Type
            Case 0
                CostStlInc = Weight * CST_FAC.C_WALE.INST * cmult
                CostStlMat = Weight * CST_FAC.C_WALE.WaleRateB * hsmult
            Case 1
                CostConInc = VolBm * CST_FAC.C_SLB.C_INST * cmult
                CostConInc += Weight_slab * CST_FAC.C_SLB.R_INST * cmult
                CostConMat = VolBm * CST_FAC.C_SLB.C_MAT * hsmult
                CostConMat += Weight_slab * CST_FAC.C_SLB.R_MAT * hsmult
        End Select

        ' Same meanings as in Calculate_WaleCost (70 installation, 69 material, 68 total), but
        ' added to instead of overwritten.
        STR_QT.Factor70 += CostStlInc + CostConInc
        STR_QT.Factor69 += CostStlMat + CostConMat
        STR_QT.Factor68 += CostStlInc + CostConInc + CostStlMat + CostConMat

    End Sub
    '#####################################################################
    '################QUANT AND COST FOR WALE BEAMS AND SLAB###############
    '#####################################################################
    Public Sub Calculate_WaleBeamQuantities(ByRef WALE As WaleSectionModule.WaleSection, ByRef STR_QT As CostResult, ByRef StageList As ProjectInfoHelper.ProjectInfo2, ByRef Use_Length As Boolean, ByRef Exc_L As Double)

        ' Repeats the quantity part of Calculate_WaleBeamQuantitiesAndCosts for a WaleSection
        ' given directly, adding to Factor71–Factor73 without pricing anything.
        Dim RevWeig As Double 'steel section area
        Dim ConcArea As Double 'concrete section area

        Dim LengthMult As Double = 1.0
        Dim unit_coefficient As Double = 1.0
        If Use_Length Then
            LengthMult = Exc_L
        End If
        Dim SpK As Double = BinaryResources.GetDouble(387) 'specific weight of steel
        If StageList.UnitSystem = 1 Then
            SpK = BinaryResources.GetDouble(388)
            unit_coefficient = BinaryResources.GetDouble(645)
        End If

        Dim Weight As Double
        Dim VolBm As Double
        Dim Weight_slab As Double
        Dim sheer4 As Double
        Dim hDam As Double

        ' Type 0 uses the beam area, multiplied by nBeams (at least 1) for multiple beams, and
        ' Type 1 the slab area; other types contribute nothing.
        Select Case WALE.Type
            Case 0
                RevWeig = WALE.BM.A
                If WALE.UseMultipleBeams Then RevWeig *= Math.Max(WALE.nBeams, 1)
            Case 1
                ConcArea = WALE.SL.Area
        End Select

        ConcArea *= Math.Pow(StageList.Span, 2)
        RevWeig *= Math.Pow(StageList.Span, 2)
        Weight = RevWeig * LengthMult * SpK
        VolBm = ConcArea * LengthMult / unit_coefficient

        STR_QT.Factor71 += Weight
        STR_QT.Factor72 += VolBm

        ' The slab rebar weight follows the same longitudinal-plus-shear formula as the priced
        ' version, and ShearSpacingHorizontal replaces the default hDam when positive.
        If WALE.Type = 1 Then
            Weight_slab = SectionModule.Slab_LongArea(WALE.SL, False) * Math.Pow(StageList.Span, 2) * LengthMult * SpK
            sheer4 = SlabReportHelpers.Slab_ShearAreaVolume(WALE.SL, False)
            hDam = BinaryResources.GetDouble(1) * LengthMult
            If WALE.SL.ShearSpacingHorizontal > 0 Then hDam = WALE.SL.ShearSpacingHorizontal
            sheer4 *= Math.Pow(StageList.Span, BinaryResources.GetDouble(43)) * LengthMult / (hDam * StageList.Span)
            Weight_slab += sheer4 * SpK
            STR_QT.Factor73 += Weight_slab
        End If

    End Sub

    '#####################################################################
    '######################SLAB QUANTITIES#############################
    '#####################################################################
    ''' <summary>
    ''' This function calculates the quantities and costs of the slabs for a given stage.
    ''' </summary>
    ''' <param name="SLB_QT">Concrete quantities and costs of the slab construction.</param>
    ''' <param name="StageNo">Current construction stage number.</param>
    Public Sub CostCalc_Slabs(ByVal safety_factor_CONCR As Double, ByVal safety_factor_SH As Double, ByRef StrutList As List(Of SoilReinforcement.Support), ByRef SLB_QT As CostResult, ByRef CST_FAC As CostInputs,
                              ByRef StageNo As Integer, ByRef StageList As ProjectInfoHelper.ProjectInfo2, ByRef Database As CountryLookup.ProjectModel)

        ' Totals across all slab-type supports, before the Exc_Lsup scaling.
        Dim SLAB_LongBarsTotalWeight_1 As Double
        Dim SLAB_QuantitiesVolume_Total_1 As Double

        ' An empty list returns without changing SLB_QT.
        If StrutList.Count = 0 Then Exit Sub
        Dim j As Integer 'stage index
        Dim istr As Integer

        Dim nStg As Integer
        Dim nStr As Integer

        Dim Density As Double = BinaryResources.GetDouble(387)
        If StageList.UnitSystem = 1 Then
            Density = BinaryResources.GetDouble(388)
        End If


        Try
            'if there are no active stages the quantities and costs are zero
            nStr = StrutList.Count - 1
            ' The same activation count as for struts, but only for Type 2 supports. Example:
            ' IsActive T,F,T with StageNo 2 gives 2.
            Dim StageCount(nStr) As Integer
            ' The stage bound comes from the first support's IsActive array, so StageNo must lie
            ' within every support's array.
            nStg = StrutList(0).IsActive.GetUpperBound(0)
            For istr = 0 To nStr
                If StrutList(istr).Type = 2 Then
                    If nStg > 0 And StageNo > 0 Then 'If there are at least 2 stages and the requested stage is not the first one
                        If StrutList(istr).IsActive(0) = True Then StageCount(istr) = 1
                        For j = 1 To StageNo
                            If StrutList(istr).IsActive(j) = True And StrutList(istr).IsActive(j - 1) = False Then StageCount(istr) += 1
                        Next
                    Else 'if there is only one stage
                        If StrutList(istr).IsActive(0) = True Then StageCount(istr) = 1
                    End If
                Else
                    StageCount(istr) = 0
                End If
            Next

            ' Here StageCount multiplies the quantity itself, so both material and installation
            ' costs scale with the number of activations.
            Dim SLAB_LongBarsWeight_1(nStr) As Double
            Dim As_Req_bot4_long_1(nStr) As Double
            ' dslb combines Density and Span² once for every slab in the loop.
            Dim dslb As Double = Density * Math.Pow(StageList.Span, 2)
            For iSlab = 0 To nStr
                If StageCount(iSlab) > 0 Then

                    As_Req_bot4_long_1(iSlab) = Database.Slabs(StrutList(iSlab).Index).RSbot(0).SteelArea + Database.Slabs(StrutList(iSlab).Index).RSbot(0).SteelArea

                    ' Rebar weight = steel area × Lfree × Mties × Density × Span².
                    SLAB_LongBarsWeight_1(iSlab) = As_Req_bot4_long_1(iSlab) * StrutList(iSlab).Lfree * CST_FAC.C_SLB.Mties * dslb
                    SLAB_LongBarsWeight_1(iSlab) *= StageCount(iSlab)
                    SLAB_LongBarsTotalWeight_1 += SLAB_LongBarsWeight_1(iSlab)
                End If
            Next

            Dim SLAB_QuantitiesVolume_1(nStr) As Double
            Dim length_unit_factor As Double = 1.0
            If StageList.UnitSystem = 1 Then
                length_unit_factor = BinaryResources.GetDouble(645)
            End If
            ' Span divided by length_unit_factor serves as the third dimension of the slab volume;
            ' UnitSystem 1 changes the divisor.
            Dim additional_slab_part_height As Double = StageList.Span / length_unit_factor

            'Concerning the VOLUME of the slab quantities
            For iSlab_n = 0 To nStr
                If StageCount(iSlab_n) > 0 Then
                    ' Volume = slab Height × Lfree × Span / length_unit_factor, then multiplied by
                    ' the activation count.
                    SLAB_QuantitiesVolume_1(iSlab_n) = Database.Slabs(StrutList(iSlab_n).Index).Height * StrutList(iSlab_n).Lfree * additional_slab_part_height
                    SLAB_QuantitiesVolume_1(iSlab_n) *= StageCount(iSlab_n)

                    SLAB_QuantitiesVolume_Total_1 = SLAB_QuantitiesVolume_Total_1 + SLAB_QuantitiesVolume_1(iSlab_n)
                End If
            Next

            ' Both totals scale by Exc_Lsup when Use_Length is set, and the reported quantities
            ' include that scaling.
            If CST_FAC.Use_Length Then
                SLAB_QuantitiesVolume_Total_1 *= CST_FAC.Exc_Lsup
                SLAB_LongBarsTotalWeight_1 *= CST_FAC.Exc_Lsup
            End If

            'REINFORCED CONCRETE SLABS QUANTITIES AND COSTS TOTAL
            SLB_QT.Factor66 = SLAB_QuantitiesVolume_Total_1
            SLB_QT.Factor67 = SLAB_LongBarsTotalWeight_1

            ' Installation items use safety_factor_CONCR and material items use safety_factor_SH.
            SLB_QT.Factor65 = SLAB_QuantitiesVolume_Total_1 * CST_FAC.C_SLB.C_INST * safety_factor_CONCR 'concrete
            SLB_QT.Factor64 = SLAB_LongBarsTotalWeight_1 * CST_FAC.C_SLB.R_INST * safety_factor_CONCR 'rebars
            SLB_QT.Factor60 = SLAB_QuantitiesVolume_Total_1 * CST_FAC.C_SLB.C_MAT * safety_factor_SH
            SLB_QT.Factor61 = SLAB_LongBarsTotalWeight_1 * CST_FAC.C_SLB.R_MAT * safety_factor_SH

            ' For non-conventional slabs, installation cost becomes quantity × Mtop, replacing the
            ' C_INST/R_INST rates and leaving out the safety factor.
            If CST_FAC.C_SLB.Conventional = False Then
                SLB_QT.Factor65 = SLAB_QuantitiesVolume_Total_1 * CST_FAC.C_SLB.Mtop
                SLB_QT.Factor64 = SLAB_LongBarsTotalWeight_1 * CST_FAC.C_SLB.Mtop
            End If

            ' Factor62 is total installation, Factor63 total material, and Factor59 their sum.
            SLB_QT.Factor62 = SLB_QT.Factor65 + SLB_QT.Factor64
            SLB_QT.Factor63 = SLB_QT.Factor60 + SLB_QT.Factor61
            SLB_QT.Factor59 = SLB_QT.Factor63 + SLB_QT.Factor62
        Catch ex As Exception
            ' Any failure zeroes every slab output field, so no partial result remains.
            SLB_QT.Factor66 = 0
            SLB_QT.Factor67 = 0

            SLB_QT.Factor65 = 0
            SLB_QT.Factor64 = 0
            SLB_QT.Factor60 = 0
            SLB_QT.Factor61 = 0

            If CST_FAC.C_SLB.Conventional = False Then
                SLB_QT.Factor65 = 0
                SLB_QT.Factor64 = 0
            End If
            SLB_QT.Factor62 = 0
            SLB_QT.Factor63 = 0
            SLB_QT.Factor59 = 0

        End Try
    End Sub
    '#####################################################################
    '######################EXCAVATION COST CALCULATION####################
    '#####################################################################
    Public Sub Calc_Exc_COST(ByVal safety_factor_soil As Double, ByVal safety_factor_Exc As Double, ByVal nstg As Integer, ByVal k As Integer, ByRef COST_FCE As CostResult, ByRef CST_FAC As CostInputs,
                             ByRef ExcSoil_List As List(Of StageListHelpers.StageSettings), ByRef Excav_Dim As WallAnalysis.RetainingWall, ByRef Excav_Vol As BoringHelpers.Boring, ByRef StageList As ProjectInfoHelper.ProjectInfo2,
                             ByVal USE_TRAPEZOIDAL_EXC As Boolean,
                             ByRef Database As CountryLookup.ProjectModel)
        'Calculates the excavation quantities
        'Calculates the cost of excavation per stage


        Dim Exc_VOL As Double
        ' Quantities for this stage; the cumulative fields are built later by adding them to the
        ' totals stored for stage k.
        Dim Exc_EXC As Double
        Dim Total_Length_of_Excavated_Panels As Double
        Dim Comp_VOL As Double
        Dim Mcomp_VOL As Double
        Dim SoilContaminationVolume As Double

        ' When nstg equals k, no quantities are computed and all six stay zero.
        If nstg = k Then
            Exc_VOL = 0
            Exc_EXC = 0
            Total_Length_of_Excavated_Panels = 0
            Comp_VOL = 0
            Mcomp_VOL = 0
            SoilContaminationVolume = 0

        Else
            'Exc_VOL is the total volume of the excavation
            Calc_Exc_Quantities(nstg, k, ExcSoil_List, Excav_Dim, Excav_Vol, Exc_VOL, Comp_VOL, Exc_EXC, StageList, USE_TRAPEZOIDAL_EXC, Database)

            ' The excavated volume is swelled by VOL_EXP percent. Example: 100 + 20 with VOL_EXP
            ' 25 gives 150.
            Total_Length_of_Excavated_Panels = (Exc_VOL + Exc_EXC) * (1.0 + CST_FAC.C_EXC.VOL_EXP / 100)

            ' Without Use_Mcompact this volume stays 0, and so does its cost line.
            If CST_FAC.C_EXC.Use_Mcompact Then Mcomp_VOL = Comp_VOL

            ' Type 0 means none and Type 1 means all of the excavated volume. Type 3 takes CP
            ' percent, so 120 with CP 10 gives 12. Any other value leaves 0.
            Select Case CST_FAC.C_EXC.ContaminationType
                Case 0 'if no contamination
                    SoilContaminationVolume = 0.0
                Case 1 'all excavated soil is contaminated
                    SoilContaminationVolume = Exc_VOL + Exc_EXC
                Case 3
                    SoilContaminationVolume = (Exc_VOL + Exc_EXC) * CST_FAC.C_EXC.CP / 100

            End Select

            ' The Exc_PER scaling comes after the swell and contamination are derived, so all six
            ' quantities scale by the same factor.
            If CST_FAC.Use_Length Then
                Exc_VOL *= CST_FAC.Exc_PER
                Exc_EXC *= CST_FAC.Exc_PER
                Total_Length_of_Excavated_Panels *= CST_FAC.Exc_PER
                Comp_VOL *= CST_FAC.Exc_PER
                Mcomp_VOL *= CST_FAC.Exc_PER
                SoilContaminationVolume *= CST_FAC.Exc_PER
            End If

            ' UnitSystem 1 multiplies every quantity by one conversion factor y before it is
            ' stored or priced.
            If StageList.UnitSystem = 1 Then
                Dim y As Double = BinaryResources.GetDouble(650)

                Exc_VOL *= y
                Exc_EXC *= y
                Total_Length_of_Excavated_Panels *= y
                Comp_VOL *= y
                Mcomp_VOL *= y
                SoilContaminationVolume *= y

            End If

        End If

        ' Stage 0 zeroes both per-stage and cumulative quantity fields, even if volumes were
        ' computed above.
        If nstg = 0 Then

            COST_FCE.Factor94 = 0
            COST_FCE.Factor95 = 0
            COST_FCE.Factor97 = 0
            COST_FCE.Factor93 = 0
            COST_FCE.Factor96 = 0
            COST_FCE.Factor98 = 0
            COST_FCE.Factor100 = 0
            COST_FCE.Factor101 = 0
            COST_FCE.Factor103 = 0
            COST_FCE.Factor99 = 0
            COST_FCE.Factor102 = 0
            COST_FCE.Factor104 = 0

        Else

            ' Factor93–98 hold this stage's quantities. Factor99–104 are cumulative: the totals
            ' stored in ExcSoil_List(k).PileLayerData plus this stage's value.
            COST_FCE.Factor94 = Comp_VOL
            COST_FCE.Factor95 = Mcomp_VOL
            COST_FCE.Factor97 = SoilContaminationVolume
            COST_FCE.Factor93 = Exc_VOL
            COST_FCE.Factor96 = Exc_EXC
            COST_FCE.Factor98 = Total_Length_of_Excavated_Panels

            COST_FCE.Factor104 = ExcSoil_List(k).PileLayerData.Factor104 + Total_Length_of_Excavated_Panels
            COST_FCE.Factor100 = ExcSoil_List(k).PileLayerData.Factor100 + Comp_VOL
            COST_FCE.Factor101 = ExcSoil_List(k).PileLayerData.Factor101 + Mcomp_VOL
            COST_FCE.Factor103 = ExcSoil_List(k).PileLayerData.Factor103 + SoilContaminationVolume
            COST_FCE.Factor99 = ExcSoil_List(k).PileLayerData.Factor99 + Exc_VOL
            COST_FCE.Factor102 = ExcSoil_List(k).PileLayerData.Factor102 + Exc_EXC
            COST_FCE.Factor104 = ExcSoil_List(k).PileLayerData.Factor104 + Total_Length_of_Excavated_Panels
        End If

        'NOW THAT EXCAVATION AREA AND VOLUME HAS BEEN CALCULATED, THE CALCULATION OF EXCAVATION COST FOR EACH STAGE IS STARTED
        Dim adjustment_exc_factor As Double = 1.0
        ' Size factor = FrictionFactor × (H_exc / ST_D)^MassFactor. Example: 1.2 × (6 / 3)^0.5 ≈
        ' 1.70. A non-positive result falls back to 1. The height comes from stage nstg, not k.
        If CST_FAC.C_EXC.Use_Sizefactors = True Then
            Dim H_exc As Double
            H_exc = ExcSoil_List(nstg).GetExcavationHeight
            adjustment_exc_factor = CST_FAC.C_EXC.FrictionFactor * (H_exc / CST_FAC.C_EXC.ST_D) ^ CST_FAC.C_EXC.MassFactor

            If adjustment_exc_factor <= 0 Then adjustment_exc_factor = 1
        End If

        ' Stage 0 zeroes every cost field and returns before any pricing.
        If nstg = 0 Then
            COST_FCE.Factor84 = 0
            COST_FCE.Factor86 = 0
            COST_FCE.Factor88 = 0
            COST_FCE.Factor87 = 0
            COST_FCE.Factor89 = 0
            COST_FCE.Factor91 = 0
            COST_FCE.Factor85 = 0
            COST_FCE.Factor90 = 0
            COST_FCE.Factor92 = 0
            COST_FCE.Factor75 = 0
            COST_FCE.Factor77 = 0
            COST_FCE.Factor79 = 0
            COST_FCE.Factor78 = 0
            COST_FCE.Factor80 = 0
            COST_FCE.Factor82 = 0
            COST_FCE.Factor76 = 0
            COST_FCE.Factor81 = 0
            COST_FCE.Factor83 = 0
            Exit Sub
        End If

        ' Fills the per-stage cost fields Factor84–92, which the lines below add to the stored
        ' totals.
        COST_ExcavationAddToStageCost(COST_FCE, safety_factor_soil, safety_factor_Exc, adjustment_exc_factor, CST_FAC, Comp_VOL, Mcomp_VOL, Exc_VOL, Exc_EXC, Total_Length_of_Excavated_Panels)

        'ACCUMULATED COSTS UP TO THIS STAGE
        COST_FCE.Factor75 = ExcSoil_List(k).PileLayerData.Factor75 + COST_FCE.Factor84
        ' Each cumulative field pairs with one per-stage field: 75/84 total, 77/86, 79/88, 78/87,
        ' 80/89, 82/91, 76/85, 81/90, 83/92.
        COST_FCE.Factor77 = ExcSoil_List(k).PileLayerData.Factor77 + COST_FCE.Factor86
        COST_FCE.Factor79 = ExcSoil_List(k).PileLayerData.Factor79 + COST_FCE.Factor88
        COST_FCE.Factor78 = ExcSoil_List(k).PileLayerData.Factor78 + COST_FCE.Factor87
        COST_FCE.Factor80 = ExcSoil_List(k).PileLayerData.Factor80 + COST_FCE.Factor89
        COST_FCE.Factor82 = ExcSoil_List(k).PileLayerData.Factor82 + COST_FCE.Factor91
        COST_FCE.Factor76 = ExcSoil_List(k).PileLayerData.Factor76 + COST_FCE.Factor85
        COST_FCE.Factor81 = ExcSoil_List(k).PileLayerData.Factor81 + COST_FCE.Factor90
        COST_FCE.Factor83 = ExcSoil_List(k).PileLayerData.Factor83 + COST_FCE.Factor92
    End Sub

    ''' <summary>
    ''' Prices one stage's excavation quantities into the per-stage cost fields. It reads Factor97,
    ''' so Calc_Exc_COST must store the contamination volume before calling it.
    ''' </summary>
    Public Sub COST_ExcavationAddToStageCost(ByRef COST_FCE As CostResult, ByRef safety_factor_soil As Double, ByRef safety_factor_Exc As Double, ByRef adjustment_exc_factor As Double, ByRef CST_FAC As CostInputs,
                                             ByRef Comp_VOL As Double, ByRef Mcomp_VOL As Double, ByRef Exc_VOL As Double, ByRef Exc_EXC As Double, ByRef Total_Length_of_Excavated_Panels As Double)
        ' Labour for this volume takes safety_factor_soil and the size adjustment. Its material
        ' partner below takes safety_factor_Exc and no adjustment, and Factor86 is their sum.
        COST_FCE.Factor88 = safety_factor_soil * adjustment_exc_factor * CST_FAC.C_EXC.B_L * Comp_VOL
        COST_FCE.Factor87 = safety_factor_Exc * CST_FAC.C_EXC.B_M * Comp_VOL
        COST_FCE.Factor86 = COST_FCE.Factor88 + COST_FCE.Factor87
        ' The other volume items each take safety_factor_soil and the size adjustment with their
        ' own rate: C_L for Mcomp_VOL, S_L for Exc_VOL and R_L for Exc_EXC.
        COST_FCE.Factor89 = safety_factor_soil * adjustment_exc_factor * CST_FAC.C_EXC.C_L * Mcomp_VOL
        COST_FCE.Factor85 = safety_factor_soil * adjustment_exc_factor * CST_FAC.C_EXC.S_L * Exc_VOL
        COST_FCE.Factor90 = safety_factor_soil * adjustment_exc_factor * CST_FAC.C_EXC.R_L * Exc_EXC
        ' The surcharge applies only the part of the MC multiplier above 1, floored at 0, to the
        ' contamination volume, with no safety factor. Example: MC 1.5 on 12 gives 6.
        COST_FCE.Factor91 = COST_FCE.Factor97 * Math.Max(CST_FAC.C_EXC.MC(CST_FAC.C_EXC.ContaminationM) - 1.0, 0.0)
        ' This item uses the swelled total with rate H_E and safety_factor_soil, but no size
        ' adjustment.
        COST_FCE.Factor92 = safety_factor_soil * CST_FAC.C_EXC.H_E * Total_Length_of_Excavated_Panels
        ' Factor84 adds up the six per-stage items into the stage's total excavation cost.
        COST_FCE.Factor84 = COST_FCE.Factor86 + COST_FCE.Factor89 + COST_FCE.Factor85 + COST_FCE.Factor90 + COST_FCE.Factor91 + COST_FCE.Factor92
    End Sub
End Module
