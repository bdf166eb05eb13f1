' Builds default safety and load factor settings for soil code cases, and turns a load column
' index into its pair of maximum and minimum factors. Most thresholds, offsets and preset values
' come from BinaryResources lookups by index or from fields of a SoilCodeCase, not from literals.
' The case adjustment works on a clone and returns it. The requirement and pile-factor setups
' build new objects or refill the caller's list. The column lookup writes only through its ByRef
' outputs, and a later stage of it can overwrite what an earlier one set.
Partial Module SoilCodeDefaults

    ''' <summary>
    ''' Both constants are passed as keys to BinaryResources.GetInt in the last column selection of
    ''' SetSoilCaseLoadFactors, so the index compared there is the looked-up value, not 37 or 39.
    ''' </summary>
    Public Const FloodCaseCode As Integer = 37
    Public Const CoastalCaseCode As Integer = 39

#Region "ADDED CODE FOR STATIC AND SEISMIC AXIAL CAPACITIES, Default SET UP OF SAFETY FACTORS"


    ''' <summary>
    ''' Returns SC.Clone with the action factors divided by SC.FS_EffectActionsLEM: drive, earth,
    ''' EQ, LP and LV with their favourable counterparts, and F_WaterDR unless it matches the
    ''' resource value. Every other field keeps the cloned value, and nothing is assigned to SC
    ''' itself despite ByRef. Example: F_LP 1.35 with FS_EffectActionsLEM 1.35 gives 1.0 in the
    ''' result, while F_LPfavor 1.0 becomes about 0.741.
    ''' </summary>
    Public Function AdjustSoilCaseForEffectOfActions(ByRef SC As SoilCodeCase) As SoilCodeCase
        ' Assigning to the function name sets the return object, and the lines below change that
        ' clone in place. They read the originals and the divisor from SC, so the division never
        ' uses an already divided value.
        AdjustSoilCaseForEffectOfActions = SC.Clone
        'dividir los valores de estabilidad de acuerdo al factor de Seguridad FS_EffectActionsLEM de la SC.

        AdjustSoilCaseForEffectOfActions.FS_DriveActive = SC.FS_DriveActive / SC.FS_EffectActionsLEM
        AdjustSoilCaseForEffectOfActions.FS_DriveAtRest = SC.FS_DriveAtRest / SC.FS_EffectActionsLEM
        AdjustSoilCaseForEffectOfActions.F_DriveEarth = SC.F_DriveEarth / SC.FS_EffectActionsLEM
        AdjustSoilCaseForEffectOfActions.F_EQ = SC.F_EQ / SC.FS_EffectActionsLEM
        AdjustSoilCaseForEffectOfActions.F_LPfavor = SC.F_LPfavor / SC.FS_EffectActionsLEM
        AdjustSoilCaseForEffectOfActions.F_LVfavor = SC.F_LVfavor / SC.FS_EffectActionsLEM
        AdjustSoilCaseForEffectOfActions.F_LP = SC.F_LP / SC.FS_EffectActionsLEM
        AdjustSoilCaseForEffectOfActions.F_LV = SC.F_LV / SC.FS_EffectActionsLEM
        ' The test reads the clone's F_WaterDR, which still equals SC.F_WaterDR at this point.
        ' When it matches GetDouble(9) it is left undivided; otherwise it is divided like the
        ' other factors.
        If AdjustSoilCaseForEffectOfActions.F_WaterDR <> BinaryResources.GetDouble(9) Then 'en caso de WDR no se divide por el FS_EffectActionsLEM
            AdjustSoilCaseForEffectOfActions.F_WaterDR = SC.F_WaterDR / SC.FS_EffectActionsLEM
        End If
    End Function

    ''' <summary>
    ''' Picks one of three preset tables by cn_u minus the resource offset GetInt(0). Any other
    ''' difference matches no Case and returns the FsRequirements as its constructor left it. Each
    ''' entry's Enabled is CBool of a resource integer, where nonzero gives True, and its Value is a
    ''' resource double looked up by index.
    ''' </summary>
    Public Function SetCN_minFSrequirements(cn_u As Integer) As FsRequirements
        Dim res As New FsRequirements
        ' Subtracting the offset lets the Case labels 0, 1 and 2 stand for three consecutive code
        ' numbers starting at the resource value.
        Select Case cn_u - BinaryResources.GetInt(0)

            ' In this table several checks share one resource index and so share one value. Toe,
            ' passive, rotation and length read GetDouble(CodeFifty), both circular checks read
            ' 843, and basal and Prandtl basal read 239.
            Case 0

                res.FS_toe.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe.Value = BinaryResources.GetDouble(CodeFifty)
                res.FS_toe_Cantilever.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Cantilever.Value = BinaryResources.GetDouble(83)
                res.FS_toe_Cantilever_Copy.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Cantilever_Copy.Value = BinaryResources.GetDouble(CodeFiftyTwo)
                res.FS_toe_Passive.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Passive.Value = BinaryResources.GetDouble(CodeFifty)
                res.FS_toe_Passive.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Passive.Value = BinaryResources.GetDouble(CodeFifty)
                res.FS_toe_Circular.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Circular.Value = BinaryResources.GetDouble(843)
                res.FS_HYD.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_HYD.Value = BinaryResources.GetDouble(230)
                res.FS_Basal.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_Basal.Value = BinaryResources.GetDouble(239)
                res.FS_Basal_PrandtlCN.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_Basal_PrandtlCN.Value = BinaryResources.GetDouble(239)
                res.FS_Basal_Circular.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_Basal_Circular.Value = BinaryResources.GetDouble(843)
                'v23
                res.FS_toe_Rotation.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Rotation.Value = BinaryResources.GetDouble(CodeFifty)
                res.FS_toe_Length.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Length.Value = BinaryResources.GetDouble(CodeFifty)

            ' Same layout as the first table with other indices. Toe, passive, rotation and length
            ' share ExcavateSlopeCode, both circular checks share 1014, and both basal checks
            ' share 230.
            Case 1

                res.FS_toe.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe.Value = BinaryResources.GetDouble(ExcavateSlopeCode)
                res.FS_toe_Cantilever.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Cantilever.Value = BinaryResources.GetDouble(CodeFiftyTwo)
                res.FS_toe_Cantilever_Copy.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Cantilever_Copy.Value = BinaryResources.GetDouble(897)
                res.FS_toe_Passive.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Passive.Value = BinaryResources.GetDouble(ExcavateSlopeCode)
                res.FS_toe_Passive.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Passive.Value = BinaryResources.GetDouble(ExcavateSlopeCode)
                res.FS_toe_Circular.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Circular.Value = BinaryResources.GetDouble(1014)
                res.FS_HYD.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_HYD.Value = BinaryResources.GetDouble(83)
                res.FS_Basal.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_Basal.Value = BinaryResources.GetDouble(230)
                res.FS_Basal_PrandtlCN.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_Basal_PrandtlCN.Value = BinaryResources.GetDouble(230)
                res.FS_Basal_Circular.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_Basal_Circular.Value = BinaryResources.GetDouble(1014)
                'v23
                res.FS_toe_Rotation.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Rotation.Value = BinaryResources.GetDouble(ExcavateSlopeCode)
                res.FS_toe_Length.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Length.Value = BinaryResources.GetDouble(ExcavateSlopeCode)

            ' In the third table toe, passive, rotation and length share 502, and both circular
            ' checks share 475. Hydraulic, basal and Prandtl basal all read CodeFiftyTwo.
            Case 2

                res.FS_toe.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe.Value = BinaryResources.GetDouble(502)
                res.FS_toe_Cantilever.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Cantilever.Value = BinaryResources.GetDouble(4)
                res.FS_toe_Cantilever_Copy.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Cantilever_Copy.Value = BinaryResources.GetDouble(CodeFifty)
                res.FS_toe_Passive.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Passive.Value = BinaryResources.GetDouble(502)
                res.FS_toe_Passive.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Passive.Value = BinaryResources.GetDouble(502)
                res.FS_toe_Circular.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Circular.Value = BinaryResources.GetDouble(475)
                res.FS_HYD.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_HYD.Value = BinaryResources.GetDouble(CodeFiftyTwo)
                res.FS_Basal.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_Basal.Value = BinaryResources.GetDouble(CodeFiftyTwo)
                res.FS_Basal_PrandtlCN.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_Basal_PrandtlCN.Value = BinaryResources.GetDouble(CodeFiftyTwo)
                res.FS_Basal_Circular.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_Basal_Circular.Value = BinaryResources.GetDouble(475)
                'v23
                res.FS_toe_Rotation.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Rotation.Value = BinaryResources.GetDouble(502)
                res.FS_toe_Length.Enabled = CBool(BinaryResources.GetInt(0)) : res.FS_toe_Length.Value = BinaryResources.GetDouble(502)

        End Select

        Return res
    End Function

    ''' <summary>
    ''' Establece los factores de resistencia que se utilizarán en la pestaña Pile Factor de la ventana principal. Se llama al cargar el Doc y al nuevo doc     
    ''' </summary>
    ''' <param name="ListPileResistanceFactors"></param>
    ''' 
    Public Sub SetUpCanadian_NBCC_PileResistanceFactors_2005(ByRef ListPileResistanceFactors As List(Of PileResistanceFactor))

        ' Clearing first means the list ends with exactly three new entries, whatever it held
        ' before, when it is refilled for another document.
        ListPileResistanceFactors.Clear()
        ' The three Adds must come before the setters below, which index into the list. Indexing
        ' an entry that does not exist yet would throw ArgumentOutOfRangeException.
        ListPileResistanceFactors.Add(New PileResistanceFactor)
        ListPileResistanceFactors.Add(New PileResistanceFactor)
        ListPileResistanceFactors.Add(New PileResistanceFactor)
        ' The slot indices come from resource lookups, so which slot holds driven, drilled or
        ' micropile factors depends on those values. Each setter fills only the entry it is called
        ' on.
        ListPileResistanceFactors(BinaryResources.GetInt(1)).SetCanadian_Driven_NBCC2005()
        ListPileResistanceFactors(BinaryResources.GetInt(0)).SetCanadian_DrilledPile_NBCC2005()
        ListPileResistanceFactors(BinaryResources.GetInt(3)).SetCANADIAN_Micropile_NBCC2005()

        ' Writes each looped entry's list position into its PileType, so the type number matches
        ' the slot the setters above filled. The loop bounds and step are resource values.
        For i = BinaryResources.GetInt(1) To ListPileResistanceFactors.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            ListPileResistanceFactors(i).PileType = i
        Next


    End Sub


#End Region


    ''' <summary>
    ''' Looks up the maximum and minimum factors for a load column index and writes them through
    ''' ValueFS_Max and ValueFS_Min. An index that no branch matches leaves the caller's values
    ''' unchanged. The stages run in order and a later match overwrites an earlier one: first the
    ''' base mapping for 0 to 26, then, above GetInt(72), the BS 6349 or fallback group, the
    ''' accidental and flood overrides, and the two AS1170 ranges.
    ''' </summary>
    Public Sub SetSoilCaseLoadFactors(ByRef SoilCaseColumnIndex As Integer, ByRef SoilCaseSelected As SoilCodeCase,
                                      ByRef ValueFS_Max As Double, ByRef ValueFS_Min As Double,
                                      Optional ByVal CheckUseAASHTOtoEC7 As Boolean = False,
                                      Optional ByVal CastDefinitionOFtypeBS6349 As Boolean = False)

        ' The grouped F_ mapping needs both flags. Otherwise each index reads its own FS_ pair
        ' from the case. VB And evaluates both operands.
        If SoilCaseSelected.UseExtendedAASHTOdefinitions = True And CheckUseAASHTOtoEC7 = True Then
            Select Case SoilCaseColumnIndex
                Case 0  'DC Dead load of structural components and non-structural attachments
                    ValueFS_Max = SoilCaseSelected.F_LP
                    ValueFS_Min = SoilCaseSelected.F_LPfavor

                Case 1  'Additional Bearing Dead load (sentence between DW Dead Load of Wearing Surfaces and Utilities)
                    ValueFS_Max = SoilCaseSelected.F_LV
                    ValueFS_Min = SoilCaseSelected.F_LVfavor

                Case 2  'EQ Extreme Force Design Case, EarthQuake
                    ValueFS_Max = SoilCaseSelected.F_EQ
                    ' On this path the earthquake minimum is fixed at 1 whatever the case holds,
                    ' and only the maximum follows F_EQ.
                    ValueFS_Min = 1

                ' Indices 3 to 11 share the F_LP pair, and every index from 12 to 26 reads the
                ' F_LV pair.
                Case 3 To 11 'LL  Live Load ----- LL,+EV,DW - - BR, PL, LS - - CR, SH
                    ValueFS_Max = SoilCaseSelected.F_LP
                    ValueFS_Min = SoilCaseSelected.F_LPfavor

                Case 12 To 13 'LV  Live Load -This is a second LL for EC7 Live load .LayoutLinearMovingLoad (LLM).Surcharge LV (q) 
                    ValueFS_Max = SoilCaseSelected.F_LV
                    ValueFS_Min = SoilCaseSelected.F_LVfavor

                ' Example: index 14 first gets F_LV and F_LVfavor. If HasAccidentalEC7 is set,
                ' both are then replaced by the FS_AccidentalTertiary pair.
                Case 14 To 15
                    ValueFS_Max = SoilCaseSelected.F_LV
                    ValueFS_Min = SoilCaseSelected.F_LVfavor


                    If SoilCaseSelected.HasAccidentalEC7 Then
                        ValueFS_Max = SoilCaseSelected.FS_AccidentalTertiary.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_AccidentalTertiary.ValMin
                    End If

                Case 16 To 26
                    ValueFS_Max = SoilCaseSelected.F_LV
                    ValueFS_Min = SoilCaseSelected.F_LVfavor

            End Select
        Else
            ' Reads one FS_ pair per index from 0 to 26. Indices outside that range get nothing
            ' here and depend on the later stages.
            Select Case SoilCaseColumnIndex

                Case 0  'DC Dead load of structural components and non-structural attachments
                    ValueFS_Max = SoilCaseSelected.FS_DeadLoad.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_DeadLoad.ValMin
                Case 1  'DW Dead Load of Wearing Surfaces and Utilities
                    ValueFS_Max = SoilCaseSelected.FS_LiveLoad.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_LiveLoad.ValMin
                Case 2  'EQ Extreme Force Design Case, EarthQuake
                    ValueFS_Max = SoilCaseSelected.FS_EQ.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_EQ.ValMin
                Case 3  'Creep
                    ValueFS_Max = SoilCaseSelected.FS_CR.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_CR.ValMin
                Case 4  'Dead Load, DW - - LR, SH
                    ValueFS_Max = SoilCaseSelected.FS_DW.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_DW.ValMin
                Case 5  'Down dragging to pile
                    ValueFS_Max = SoilCaseSelected.FS_DDRAG.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_DDRAG.ValMin
                Case 6  'EH Horizontal earth pressure 
                    ValueFS_Max = SoilCaseSelected.FS_EH.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_EH.ValMin
                Case 7 'EL Accumulated locked in force effects resulting from the construction process, including secondary forces from post-tensioning
                    ValueFS_Max = SoilCaseSelected.FS_EL.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_EL.ValMin
                Case 8  'ES Earth Surcharge Load
                    ValueFS_Max = SoilCaseSelected.FS_ES.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_ES.ValMin
                Case 9  'EV Vertical pressure from dead load of earth fill
                    ValueFS_Max = SoilCaseSelected.FS_EV.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_EV.ValMin
                Case 10  'PS Secondary Forces from Post-Tensioning
                    ValueFS_Max = SoilCaseSelected.FS_PS.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_PS.ValMin
                Case 11 'SH Shrinkage Load
                    ValueFS_Max = SoilCaseSelected.FS_SH.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_SH.ValMin
                Case 12 'BRBraking Force
                    ValueFS_Max = SoilCaseSelected.FS_BR.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_BR.ValMin
                Case 13 'CE Centrifugal Force
                    ValueFS_Max = SoilCaseSelected.FS_CE.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_CE.ValMin
                Case 14 'CR Creep Load
                    ValueFS_Max = SoilCaseSelected.FS_CT.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_CT.ValMin
                Case 15 'CV Vessel Collision Load
                    ValueFS_Max = SoilCaseSelected.FS_CV.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_CV.ValMin
                Case 16 'FR Friction
                    ValueFS_Max = SoilCaseSelected.FS_FR.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_FR.ValMin
                Case 17 'IC Ice Load
                    ValueFS_Max = SoilCaseSelected.FS_Other.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_Other.ValMin
                Case 18 'IM Vehicular Dynamic Load Allowance
                    ValueFS_Max = SoilCaseSelected.FS_IM.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_IM.ValMin
                Case 19 'LR Live Load Surcharge
                    ValueFS_Max = SoilCaseSelected.FS_LS.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_LS.ValMin
                Case 20 'PL Pedestrian Live Load
                    ValueFS_Max = SoilCaseSelected.FS_PL.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_PL.ValMin
                Case 21 'SE Settlement
                    ValueFS_Max = SoilCaseSelected.FS_SE.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_SE.ValMin
                Case 22 'TG Extreme Differential Temperature Load
                    ValueFS_Max = SoilCaseSelected.FS_TG.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_TG.ValMin
                Case 23 'TU Temperature Uniform
                    ValueFS_Max = SoilCaseSelected.FS_TU.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_TU.ValMin
                Case 24 'WA Water Load and Stream Pressure
                    ValueFS_Max = SoilCaseSelected.FS_WA.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_WA.ValMin
                Case 25 'WL Wind on Live Load
                    ValueFS_Max = SoilCaseSelected.FS_WL.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_WL.ValMin
                Case 26 'WS Wind Load on Structure
                    ValueFS_Max = SoilCaseSelected.FS_WS.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_WS.ValMin
            End Select
        End If

        ' Everything below applies only to indices above the resource threshold GetInt(72), and it
        ' can replace whatever the base mapping assigned.
        If SoilCaseColumnIndex > BinaryResources.GetInt(72) Then
            ' CastDefinitionOFtypeBS6349 lets a caller force this group even when the case itself
            ' lacks the extended BS 6349 definitions.
            If SoilCaseSelected.HasExtendedBS_6349_definitions Or CastDefinitionOFtypeBS6349 Then
                ' The index is made relative to GetInt(73), so the first BS 6349 column maps to
                ' case 0. Relative offsets outside 0 to 12 keep their earlier values.
                Select Case SoilCaseColumnIndex - BinaryResources.GetInt(73)  'missing loadtypes BS code 6349
                    Case 0  'Wind on structure, transiet loads due to erection operations
                        ValueFS_Max = SoilCaseSelected.FS_WT.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_WT.ValMin
                    Case 1 'Wind on vehicles
                        ValueFS_Max = SoilCaseSelected.FS_WV.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_WV.ValMin

                    Case 2 'Traction 
                        ValueFS_Max = SoilCaseSelected.FS_FA_T.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_FA_T.ValMin
                    Case 3 'Centrifugal Force
                        ValueFS_Max = SoilCaseSelected.FS_FA_C.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_FA_C.ValMin
                    Case 4 'Longitudinal Force
                        ValueFS_Max = SoilCaseSelected.FS_FA_L.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_FA_L.ValMin
                    Case 5 'Braking force
                        ValueFS_Max = SoilCaseSelected.FS_FA_B.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_FA_B.ValMin

                    Case 6 'Derailemt Container load
                        ValueFS_Max = SoilCaseSelected.FS_BT_D.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_BT_D.ValMin

                    Case 7 'Load applied on machine crane tower
                        ValueFS_Max = SoilCaseSelected.FS_MR.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_MR.ValMin
                    Case 8 'Load applied on machine crane tower in earthquake situations
                        ValueFS_Max = SoilCaseSelected.FS_MR_E.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_MR_E.ValMin

                    Case 9 'Thermal load
                        ValueFS_Max = SoilCaseSelected.FS_TH.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_TH.ValMin

                    Case 10 'SNOW (cancel de EC7)
                        ValueFS_Max = SoilCaseSelected.FS_SNOW.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_SNOW.ValMin

                    Case 11 'LL Grua (CRANE_LL)
                        ValueFS_Max = SoilCaseSelected.FS_CRANE_LL.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_CRANE_LL.ValMin

                    Case 12 'DL Grua (CRANE_DL)
                        ValueFS_Max = SoilCaseSelected.FS_CRANE_DL.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_CRANE_DL.ValMin

                End Select

            Else 'if no extendedBS_6349_definitions

                ' Without the BS 6349 group, every index in this range first gets a default pair,
                ' which the specific cases below may replace. The default is FS_LiveLoad under
                ' extended AASHTO definitions and the F_LV pair otherwise.
                If SoilCaseSelected.UseExtendedAASHTOdefinitions Then
                    ValueFS_Max = SoilCaseSelected.FS_LiveLoad.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_LiveLoad.ValMin
                Else
                    ValueFS_Max = SoilCaseSelected.F_LV
                    ValueFS_Min = SoilCaseSelected.F_LVfavor
                End If


                Select Case SoilCaseColumnIndex
                    ' These Case values are read from resources at run time, and Select Case takes
                    ' the first match. The snow and crane columns therefore sit at offsets 0, 1
                    ' and 2 from GetInt(82).
                    Case BinaryResources.GetInt(82) 'Nota V23. No es un factor si no que un clima
                        ValueFS_Max = SoilCaseSelected.FS_SNOW.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_SNOW.ValMin

                    Case BinaryResources.GetInt(82) + 1 'LL Grua (CRANE_LL)
                        ValueFS_Max = SoilCaseSelected.FS_CRANE_LL.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_CRANE_LL.ValMin

                    Case BinaryResources.GetInt(82) + 2 'DL Grua (CRANE_DL)
                        ValueFS_Max = SoilCaseSelected.FS_CRANE_DL.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_CRANE_DL.ValMin

                    Case BinaryResources.GetInt(306) 'Inundaciones costeras
                        ' Without HasFloodFactor the flood column keeps the default pair set just
                        ' above.
                        If SoilCaseSelected.HasFloodFactor Then
                            ValueFS_Max = SoilCaseSelected.FS_FLOOD_COASTAL.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_FLOOD_COASTAL.ValMin
                        End If

                    Case BinaryResources.GetInt(304) 'Otras inundaciones
                        If SoilCaseSelected.HasFloodFactor Then
                            ValueFS_Max = SoilCaseSelected.FS_FLOOD_NONCOASTAL.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_FLOOD_NONCOASTAL.ValMin
                        End If


                End Select

            End If  'terminan definiciones bs6349 / eurocodes

            ' This selection runs after either branch, so the accidental and flood overrides also
            ' apply when the BS 6349 group was used.
            Select Case SoilCaseColumnIndex
                Case BinaryResources.GetInt(FloodCaseCode)
                    ValueFS_Max = SoilCaseSelected.FS_AccidentalPrimary.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_AccidentalPrimary.ValMin

                ' When HasAccidentalEC7 is set, the tertiary pair takes priority over the
                ' secondary one.
                Case BinaryResources.GetInt(CoastalCaseCode)
                    ValueFS_Max = SoilCaseSelected.FS_AccidentalSecondary.ValMax
                    ValueFS_Min = SoilCaseSelected.FS_AccidentalSecondary.ValMin
                    If SoilCaseSelected.HasAccidentalEC7 Then
                        ValueFS_Max = SoilCaseSelected.FS_AccidentalTertiary.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_AccidentalTertiary.ValMin
                    End If

                ' The flood mapping appears again here so it also reaches the BS 6349 branch,
                ' which has no flood cases of its own. On the other branch it writes the same pair
                ' a second time.
                Case BinaryResources.GetInt(306) 'Only applicable NBCCC 2020, section 4.1.16. FLOODS
                    If SoilCaseSelected.HasFloodFactor Then
                        ValueFS_Max = SoilCaseSelected.FS_FLOOD_COASTAL.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_FLOOD_COASTAL.ValMin
                    End If

                Case BinaryResources.GetInt(304) 'Only applicable NBCCC 2020, section 4.1.16. FLOODS
                    If SoilCaseSelected.HasFloodFactor Then
                        ValueFS_Max = SoilCaseSelected.FS_FLOOD_NONCOASTAL.ValMax
                        ValueFS_Min = SoilCaseSelected.FS_FLOOD_NONCOASTAL.ValMin
                    End If


            End Select

            'New AS Australian Standar AS1170  
            If SoilCaseColumnIndex < BinaryResources.GetInt(172) And SoilCaseColumnIndex > BinaryResources.GetInt(263) Then
                ' Both bounds of the enclosing range are exclusive. With lower bound L read from
                ' GetInt(263), index L+1 maps to case 0 and L+10 to case 9. Any offset past 9 that
                ' is still inside the range keeps the values set by earlier stages.
                If SoilCaseSelected.HasAS1170Factors Then
                    Select Case SoilCaseColumnIndex - (BinaryResources.GetInt(263) + 1)
                        Case 0  'New AS1170 .FS_AS1170_FLOORS_DISTRIBUTED
                            ValueFS_Max = SoilCaseSelected.FS_AS1170_FLOORS_DISTRIBUTED.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_AS1170_FLOORS_DISTRIBUTED.ValMin
                        Case 1  'New AS1170 .FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER
                            ValueFS_Max = SoilCaseSelected.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMin
                        Case 2  'New AS1170 .FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT
                            ValueFS_Max = SoilCaseSelected.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMin
                        Case 3  'New AS1170 .FS_AS1170_ROOFS_DISTRIBUTED_OTHER
                            ValueFS_Max = SoilCaseSelected.FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMin
                        Case 4  'New AS1170 .FS_AS1170_FLOORS_CONCENTRATED
                            ValueFS_Max = SoilCaseSelected.FS_AS1170_FLOORS_CONCENTRATED.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_AS1170_FLOORS_CONCENTRATED.ValMin
                        Case 5  'New AS1170 .FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC
                            ValueFS_Max = SoilCaseSelected.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMin
                        Case 6  'New AS1170 .FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT
                            ValueFS_Max = SoilCaseSelected.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMin
                        Case 7  'New AS1170 .FS_AS1170_ROOFS_CONCENTRATED_OTHER
                            ValueFS_Max = SoilCaseSelected.FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMin
                        Case 8  'New AS1170 .FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES
                            ValueFS_Max = SoilCaseSelected.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMin
                        Case 9  'New AS1170 .FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT
                            ValueFS_Max = SoilCaseSelected.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMin

                    End Select

                Else 'If SoilCaseSelected.HasAS1170Factors dont have use factor for obras tipo vivienda, y administración. De todas formas por el as los asigno los tipo AASHTO

                    ' Without AS1170 factors, this whole range gets the F_LV pair and overwrites
                    ' whatever the earlier stages set.
                    ValueFS_Min = SoilCaseSelected.F_LVfavor
                    ValueFS_Max = SoilCaseSelected.F_LV  ' non EC7 case

                End If

            End If
            'New AS Australia Standar AS1170
            If SoilCaseColumnIndex < BinaryResources.GetInt(301) And SoilCaseColumnIndex > BinaryResources.GetInt(296) Then 'AS1170 others
                ' Uses the same offset scheme as the range above, with GetInt(296) as the
                ' exclusive lower bound, so the first index inside maps to FS_Additional1.
                If SoilCaseSelected.HasAS1170Factors Then

                    Select Case SoilCaseColumnIndex - (BinaryResources.GetInt(296) + 1)
                        Case 0
                            ValueFS_Max = SoilCaseSelected.FS_Additional1.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_Additional1.ValMin
                        Case 1
                            ValueFS_Max = SoilCaseSelected.FS_Additional2.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_Additional2.ValMin
                        Case 2
                            ValueFS_Max = SoilCaseSelected.FS_Additional3.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_Additional3.ValMin
                        Case 3
                            ValueFS_Max = SoilCaseSelected.FS_Additional4.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_Additional4.ValMin
                        Case 4
                            ValueFS_Max = SoilCaseSelected.FS_Additional5.ValMax
                            ValueFS_Min = SoilCaseSelected.FS_Additional5.ValMin

                    End Select

                Else

                    ' Without AS1170 factors these columns take the water factors instead, with
                    ' F_WaterDR as the minimum and F_WaterRES as the maximum.
                    ValueFS_Min = SoilCaseSelected.F_WaterDR
                    ValueFS_Max = SoilCaseSelected.F_WaterRES

                End If

            End If


        End If 'de Numero de codigos

    End Sub


End Module
