' Fills the maximum and minimum load factor pairs of a SoilCodeCase for one load combination. The
' fixed factor values come from BinaryResources by index rather than from literals.
' SetAASHTOcaseFactors and SetCanadianCaseFactors follow the same pattern: they seed defaults, use
' a Select on the case number to choose per-case values, and then call shared helpers that each
' overwrite a whole group of pairs (permanent, transient or "other"). Several helpers write the
' same fields, so the order of calls decides which value survives, and a later write always
' replaces an earlier one. SetValuesToSoilCaseLoadFactors is a separate setter that writes a
' single pair chosen by a flat index.
Partial Friend Module SoilCodeDefaults

    '*************************************************************************************
    '
    '          Code Case Loads and Factores
    '
    '*************************************************************************************


    Public Sub SetValuesToSoilCaseLoadFactors(ByRef i As Integer, ByRef CodeCase As SoilCodeCase, ByRef ValMaximum As Double, ByRef ValMinimum As Double)

        ' Maps a flat index to one ValMax/ValMin pair on CodeCase, so a caller can fill pairs row
        ' by row without naming fields. Indices 0 to 58 are handled. Any other index matches no
        ' Case and returns with CodeCase unchanged and no error. Both values are copied as given,
        ' with no check that ValMaximum is at least ValMinimum. For example, i = 23 writes FS_TU,
        ' and i = 54 writes FS_Additional1.
        Select Case i

            Case 0 '  "Dead Load"
                CodeCase.FS_DeadLoad.ValMax = ValMaximum
                CodeCase.FS_DeadLoad.ValMin = ValMinimum
            Case 1 '  "Live Load LL"
                CodeCase.FS_LiveLoad.ValMax = ValMaximum
                CodeCase.FS_LiveLoad.ValMin = ValMinimum
            Case 2 '  "Earthquake"
                CodeCase.FS_EQ.ValMax = ValMaximum
                CodeCase.FS_EQ.ValMin = ValMinimum
            Case 3 '  "Creep / Rheological Effect"
                CodeCase.FS_CR.ValMax = ValMaximum
                CodeCase.FS_CR.ValMin = ValMinimum
            Case 4 '  "Down Drag (WD)"
                CodeCase.FS_DW.ValMax = ValMaximum
                CodeCase.FS_DW.ValMin = ValMinimum
            Case 5 '  "Down Drag (DD)"
                CodeCase.FS_DDRAG.ValMax = ValMaximum
                CodeCase.FS_DDRAG.ValMin = ValMinimum
            Case 6 '  "Horizontal Alignment (EH)"
                CodeCase.FS_EH.ValMax = ValMaximum
                CodeCase.FS_EH.ValMin = ValMinimum
            Case 7 '  "Surcharge Load (EL)"
                CodeCase.FS_EL.ValMax = ValMaximum
                CodeCase.FS_EL.ValMin = ValMinimum
            Case 8 '  "Surcharge Due to Earth (EQ)"
                CodeCase.FS_ES.ValMax = ValMaximum
                CodeCase.FS_ES.ValMin = ValMinimum
            Case 9 '  "Vertical Pressure Fv"
                CodeCase.FS_EV.ValMax = ValMaximum
                CodeCase.FS_EV.ValMin = ValMinimum

            Case 10 '  "Secondary Effect (PS)"
                CodeCase.FS_PS.ValMax = ValMaximum
                CodeCase.FS_PS.ValMin = ValMinimum

            Case 11 '  "Shrinkage (SH)"
                CodeCase.FS_SH.ValMax = ValMaximum
                CodeCase.FS_SH.ValMin = ValMinimum

            Case 12 '  "Braking Force (BR)"
                CodeCase.FS_BR.ValMax = ValMaximum
                CodeCase.FS_BR.ValMin = ValMinimum

            Case 13 '  "Centrifugal (CE)"
                CodeCase.FS_CE.ValMax = ValMaximum
                CodeCase.FS_CE.ValMin = ValMinimum

            Case 14 '  "Impact (CT)"
                CodeCase.FS_CT.ValMax = ValMaximum
                CodeCase.FS_CT.ValMin = ValMinimum

            Case 15 '  "Vehicular Collision Force (CV)"
                CodeCase.FS_CV.ValMax = ValMaximum
                CodeCase.FS_CV.ValMin = ValMinimum

            Case 16 '  "Friction (FR)"
                CodeCase.FS_FR.ValMax = ValMaximum
                CodeCase.FS_FR.ValMin = ValMinimum

            Case 17 '  "Forces Caused by Deformations (REA)"
                ' Index 17 writes FS_Other, not a field named after its label, so keep this
                ' pairing if the labels or fields are renamed.
                CodeCase.FS_Other.ValMax = ValMaximum
                CodeCase.FS_Other.ValMin = ValMinimum

            Case 18 '  "Imposed Deformations (IM)"
                CodeCase.FS_IM.ValMax = ValMaximum
                CodeCase.FS_IM.ValMin = ValMinimum

            Case 19 '  "Locking Force "
                CodeCase.FS_LS.ValMax = ValMaximum
                CodeCase.FS_LS.ValMin = ValMinimum

            Case 20 '  "Pedestrian Loading (PL)"
                CodeCase.FS_PL.ValMax = ValMaximum
                CodeCase.FS_PL.ValMin = ValMinimum

            Case 21 '  "Seismic Stresses"
                CodeCase.FS_SE.ValMax = ValMaximum
                CodeCase.FS_SE.ValMin = ValMinimum

            Case 22 '  "Continuous Beam (TG)"
                CodeCase.FS_TG.ValMax = ValMaximum
                CodeCase.FS_TG.ValMin = ValMinimum

            Case 23 '  "Temperature Uniform (TU)"
                CodeCase.FS_TU.ValMax = ValMaximum
                CodeCase.FS_TU.ValMin = ValMinimum

            Case 24 '  "Water Load and Stream Pressure (WA)"
                CodeCase.FS_WA.ValMax = ValMaximum
                CodeCase.FS_WA.ValMin = ValMinimum

            Case 25 '  "Wind Load On Live Load (WL)"
                CodeCase.FS_WL.ValMax = ValMaximum
                CodeCase.FS_WL.ValMin = ValMinimum

            Case 26 '  "Wind On Structures (WS)"
                CodeCase.FS_WS.ValMax = ValMaximum
                CodeCase.FS_WS.ValMin = ValMinimum

            Case 27 '  "Wind on Load Surface (WT)"
                CodeCase.FS_WT.ValMax = ValMaximum
                CodeCase.FS_WT.ValMin = ValMinimum

            Case 28 '  "Wind on Structure and Live Load (WV)"
                CodeCase.FS_WV.ValMax = ValMaximum
                CodeCase.FS_WV.ValMin = ValMinimum

            Case 29 '  "Truncated Cone (FA_T)"
                CodeCase.FS_FA_T.ValMax = ValMaximum
                CodeCase.FS_FA_T.ValMin = ValMinimum

            Case 30 '  "Cylinder (FA_C)"
                CodeCase.FS_FA_C.ValMax = ValMaximum
                CodeCase.FS_FA_C.ValMin = ValMinimum

            Case 31 '  "Load (FA_L)"
                CodeCase.FS_FA_L.ValMax = ValMaximum
                CodeCase.FS_FA_L.ValMin = ValMinimum

            Case 32 '  "Bolt Capacity (FA_B)"
                CodeCase.FS_FA_B.ValMax = ValMaximum
                CodeCase.FS_FA_B.ValMin = ValMinimum

            Case 33 '  "Concrete Breakout Design Strength (BT_D)"
                CodeCase.FS_BT_D.ValMax = ValMaximum
                CodeCase.FS_BT_D.ValMin = ValMinimum

            Case 34 '  "Moment Demand (MREQ)"
                CodeCase.FS_MR.ValMax = ValMaximum
                CodeCase.FS_MR.ValMin = ValMinimum

            Case 35 '  "Moment Capacity (MR_E)"
                CodeCase.FS_MR_E.ValMax = ValMaximum
                CodeCase.FS_MR_E.ValMin = ValMinimum

            Case 36 '  "Tension Force Demand (TH) for Tension Force Capacity (TR)"
                CodeCase.FS_TH.ValMax = ValMaximum
                CodeCase.FS_TH.ValMin = ValMinimum

            Case 37 '  "Snow (S)"
                CodeCase.FS_SNOW.ValMax = ValMaximum
                CodeCase.FS_SNOW.ValMin = ValMinimum

            Case 38 '  "Crane 1 Load (LL_C)"
                CodeCase.FS_CRANE_LL.ValMax = ValMaximum
                CodeCase.FS_CRANE_LL.ValMin = ValMinimum

            Case 39 '  "Crane 1 Dead Load (DL_C)"
                CodeCase.FS_CRANE_DL.ValMax = ValMaximum
                CodeCase.FS_CRANE_DL.ValMin = ValMinimum

            Case 40
                ' Indices 40 and 41 have no label and address the accidental primary and secondary
                ' pairs.
                CodeCase.FS_AccidentalPrimary.ValMax = ValMaximum
                CodeCase.FS_AccidentalPrimary.ValMin = ValMinimum

            Case 41
                CodeCase.FS_AccidentalSecondary.ValMax = ValMaximum
                CodeCase.FS_AccidentalSecondary.ValMin = ValMinimum

            'Loads AS1170
            Case 42
                ' Indices 42 to 51 address the AS1170 pairs in the order listed, and each index is
                ' hard-wired, so inserting a factor means renumbering every later Case by hand.
                CodeCase.FS_AS1170_FLOORS_DISTRIBUTED.ValMax = ValMaximum
                CodeCase.FS_AS1170_FLOORS_DISTRIBUTED.ValMin = ValMinimum

            Case 43
                CodeCase.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMax = ValMaximum
                CodeCase.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMin = ValMinimum

            Case 44
                CodeCase.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMax = ValMaximum
                CodeCase.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMin = ValMinimum

            Case 45
                CodeCase.FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMax = ValMaximum
                CodeCase.FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMin = ValMinimum

            Case 46
                CodeCase.FS_AS1170_FLOORS_CONCENTRATED.ValMax = ValMaximum
                CodeCase.FS_AS1170_FLOORS_CONCENTRATED.ValMin = ValMinimum

            Case 47
                CodeCase.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMax = ValMaximum
                CodeCase.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMin = ValMinimum

            Case 48
                CodeCase.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMax = ValMaximum
                CodeCase.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMin = ValMinimum

            Case 49
                CodeCase.FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMax = ValMaximum
                CodeCase.FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMin = ValMinimum

            Case 50
                CodeCase.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMax = ValMaximum
                CodeCase.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMin = ValMinimum

            Case 51
                CodeCase.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMax = ValMaximum
                CodeCase.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMin = ValMinimum

            'Flood Loads
            Case 52
                CodeCase.FS_FLOOD_COASTAL.ValMax = ValMaximum
                CodeCase.FS_FLOOD_COASTAL.ValMin = ValMinimum

            Case 53
                CodeCase.FS_FLOOD_NONCOASTAL.ValMax = ValMaximum
                CodeCase.FS_FLOOD_NONCOASTAL.ValMin = ValMinimum

            Case 54 'External Buoyancy
                ' Indices 54 to 58 fill the five generic additional slots in order, and only 54
                ' carries a label.
                CodeCase.FS_Additional1.ValMax = ValMaximum
                CodeCase.FS_Additional1.ValMin = ValMinimum

            Case 55
                CodeCase.FS_Additional2.ValMax = ValMaximum
                CodeCase.FS_Additional2.ValMin = ValMinimum

            Case 56
                CodeCase.FS_Additional3.ValMax = ValMaximum
                CodeCase.FS_Additional3.ValMin = ValMinimum

            Case 57
                CodeCase.FS_Additional4.ValMax = ValMaximum
                CodeCase.FS_Additional4.ValMin = ValMinimum

            Case 58
                CodeCase.FS_Additional5.ValMax = ValMaximum
                CodeCase.FS_Additional5.ValMin = ValMinimum

        End Select


    End Sub

    ''' <summary>
    ''' This sub Select This sub Select the oord factores according to the AASHTO Code
    ''' </summary>
    ''' <param name="CodeCase">Code reference</param>
    ''' <param name="i">Index of the load combination case</param>
    Public Sub SetAASHTOcaseFactors(ByRef CodeCase As SoilCodeCase, ByRef i As Integer, Optional ByVal AS1170Code As Boolean = False)
        ' Builds one AASHTO combination numbered by i in ordered stages. It seeds the "other"
        ' group plus WA and FR, applies the case's overrides and choices, writes the permanent
        ' group (uniform or tabulated), and then writes the transient group. Last, when the case
        ' sets the earthquake flag, it calls SetASCE7_SpecificCaseFactors. An index with no Case,
        ' such as 14 to 24 or above 71, keeps every default: tabulated permanents and the starting
        ' transient pair.
        Dim flag As Boolean
        ' Temporal0, OtherLoads and LiveLoad start from the same resource entry, so cases that
        ' leave them alone still pass defined values to the helpers at the end.
        Dim Temporal0 As Double = BinaryResources.GetDouble(9)
        Dim OtherLoads As Double = BinaryResources.GetDouble(9)
        Dim LiveLoad As Double = BinaryResources.GetDouble(9)

        Dim AASHTO_EarthquakeFlag As Boolean

        ' Seeds the whole "other" group before the Select so that case-specific writes below can
        ' override it. SetAASHTO_OtherLoads takes the minimum before the maximum.
        SetAASHTO_OtherLoads(CodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

        ' Replaces the WA and FR values that the seed call just wrote. Construction cases 12 and
        ' 13 replace them again inside the Select.
        CodeCase.FS_WA.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_WA.ValMin = BinaryResources.GetDouble(9)
        CodeCase.FS_FR.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_FR.ValMin = BinaryResources.GetDouble(9)

        Select Case i
            Case 0 'Group I (Gravity) 
                ' The resource integer is masked to its low byte, and any nonzero byte reads as
                ' True. True makes the permanent stage use Temporal0 for all permanent pairs
                ' instead of the tabulated values.
                flag = CBool(BinaryResources.GetInt(0) And &HFF)
                Temporal0 = BinaryResources.GetDouble(9)
                OtherLoads = BinaryResources.GetDouble(9)
                LiveLoad = BinaryResources.GetDouble(9)

                ' Reseeds the entire "other" group with a second resource pair for this case,
                ' discarding the defaults set before the Select.
                SetAASHTO_OtherLoads(CodeCase, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))

            Case 1 'Group II (Wind) 
                ' Cases 1 to 5 change only the transient pair and sometimes WS. flag stays False
                ' there, so the permanent pairs come from the table.
                OtherLoads = BinaryResources.GetDouble(629)
                LiveLoad = BinaryResources.GetDouble(8)

            Case 2 'Group III (LL plus Wind at 30 mph) 
                OtherLoads = BinaryResources.GetDouble(897)
                LiveLoad = BinaryResources.GetDouble(8)

            Case 3 'Group IV (Stream at High Water Only Without Wind) 
                OtherLoads = BinaryResources.GetDouble(8)
                LiveLoad = BinaryResources.GetDouble(8)

                ' WS is not written again by the helpers called after the Select in this path, so
                ' the value set here is final for the case.
                CodeCase.FS_WS.ValMax = BinaryResources.GetDouble(CodeFiftyTwo) 'No wind on substructures reason for control
                CodeCase.FS_WS.ValMin = BinaryResources.GetDouble(8)

            Case 4
                OtherLoads = BinaryResources.GetDouble(8)
                LiveLoad = BinaryResources.GetDouble(8)

            Case 5 'Group V (LL plus IM and at 30 mph) 
                OtherLoads = BinaryResources.GetDouble(897)
                LiveLoad = BinaryResources.GetDouble(8)

                CodeCase.FS_WS.ValMax = BinaryResources.GetDouble(CodeTwentyTwo)
                CodeCase.FS_WS.ValMin = BinaryResources.GetDouble(8)
            Case 6 'Group  VI  extreme 2
                ' Case 6 changes only the EQ pair, so OtherLoads and LiveLoad keep their starting
                ' values and flag stays False.
                CodeCase.FS_EQ.ValMax = BinaryResources.GetDouble(9)
                CodeCase.FS_EQ.ValMin = BinaryResources.GetDouble(9)

            Case 7 'Group  VII  extreme 1
                OtherLoads = BinaryResources.GetDouble(CodeSeventeen)
                LiveLoad = BinaryResources.GetDouble(8)

                ' The earthquake flag stays False in case 7, and no later helper writes EQ, CT,
                ' CV, FS_Other or the accidental secondary pair. The values set here therefore
                ' stand as written.
                CodeCase.FS_EQ.ValMax = BinaryResources.GetDouble(8)
                CodeCase.FS_EQ.ValMin = BinaryResources.GetDouble(8)

                CodeCase.FS_CT.ValMax = BinaryResources.GetDouble(9)
                CodeCase.FS_CT.ValMin = BinaryResources.GetDouble(8)

                CodeCase.FS_CV.ValMax = BinaryResources.GetDouble(9)
                CodeCase.FS_CV.ValMin = BinaryResources.GetDouble(8)

                CodeCase.FS_Other.ValMax = BinaryResources.GetDouble(9)
                CodeCase.FS_Other.ValMin = BinaryResources.GetDouble(8)

                CodeCase.FS_AccidentalSecondary.ValMax = BinaryResources.GetDouble(9)
                CodeCase.FS_AccidentalSecondary.ValMin = BinaryResources.GetDouble(8)

            Case 8 'Group VIII /  extreme 2
                flag = CBool(BinaryResources.GetInt(0) And &HFF)
                ' Cases 8 to 13 read flag, so whether their permanents are uniform or tabulated is
                ' decided by resource data rather than fixed in code.
                OtherLoads = BinaryResources.GetDouble(9)
                LiveLoad = BinaryResources.GetDouble(8)

                ' Ignoring wind on structures in combination with LL 
                CodeCase.FS_WS.ValMax = BinaryResources.GetDouble(5)
                CodeCase.FS_WS.ValMin = BinaryResources.GetDouble(8)

            Case 9 'Group IX /  extreme 1
                flag = CBool(BinaryResources.GetInt(0) And &HFF)
                OtherLoads = BinaryResources.GetDouble(4)
                LiveLoad = BinaryResources.GetDouble(8)

            Case 10 'Group X /  extreme 2
                flag = CBool(BinaryResources.GetInt(0) And &HFF)
                OtherLoads = BinaryResources.GetDouble(155)
                LiveLoad = BinaryResources.GetDouble(8)

            Case 11
                flag = CBool(BinaryResources.GetInt(0) And &HFF)
                OtherLoads = BinaryResources.GetDouble(8)
                LiveLoad = BinaryResources.GetDouble(8)
                CodeCase.FS_WS.ValMax = BinaryResources.GetDouble(2) 'No wind on substructures
                CodeCase.FS_WS.ValMin = BinaryResources.GetDouble(8)

            Case 12 'Construction 1
                flag = CBool(BinaryResources.GetInt(0) And &HFF)
                Temporal0 = BinaryResources.GetDouble(8)
                OtherLoads = BinaryResources.GetDouble(83)
                LiveLoad = BinaryResources.GetDouble(8)

                ' Construction cases override the WA and FR pairs written before the Select. This
                ' works only because those writes come after the seed.
                CodeCase.FS_WA.ValMax = BinaryResources.GetDouble(8)
                CodeCase.FS_WA.ValMin = BinaryResources.GetDouble(8)

                CodeCase.FS_FR.ValMax = BinaryResources.GetDouble(8)
                CodeCase.FS_FR.ValMin = BinaryResources.GetDouble(8)

            Case 13 'Construction 2
                flag = CBool(BinaryResources.GetInt(0) And &HFF)
                Temporal0 = BinaryResources.GetDouble(8)
                OtherLoads = BinaryResources.GetDouble(234)
                LiveLoad = BinaryResources.GetDouble(8)

                CodeCase.FS_WA.ValMax = BinaryResources.GetDouble(8)
                CodeCase.FS_WA.ValMin = BinaryResources.GetDouble(8)
                CodeCase.FS_FR.ValMax = BinaryResources.GetDouble(8)
                CodeCase.FS_FR.ValMin = BinaryResources.GetDouble(8)


            Case 25 'Group I (Gravity) + Flood Loads
                ' Case 25 changes only the transient pair and leaves flag False.
                OtherLoads = BinaryResources.GetDouble(CodeFiftyTwo)
                LiveLoad = BinaryResources.GetDouble(8)

            Case 35
                OtherLoads = BinaryResources.GetDouble(230)
                LiveLoad = BinaryResources.GetDouble(8)
                ' Cases 35 to 43 read a second flag. When its low byte is nonzero, the ASCE7
                ' handler runs after every other stage and receives i unchanged, so anything it
                ' writes takes precedence.
                AASHTO_EarthquakeFlag = CBool(BinaryResources.GetInt(0) And &HFF)

            Case 36
                OtherLoads = BinaryResources.GetDouble(230)
                LiveLoad = BinaryResources.GetDouble(8)
                AASHTO_EarthquakeFlag = CBool(BinaryResources.GetInt(0) And &HFF)

            Case 37
                OtherLoads = BinaryResources.GetDouble(9)
                LiveLoad = BinaryResources.GetDouble(8)
                AASHTO_EarthquakeFlag = CBool(BinaryResources.GetInt(0) And &HFF)

            Case 38
                OtherLoads = BinaryResources.GetDouble(9)
                LiveLoad = BinaryResources.GetDouble(8)
                AASHTO_EarthquakeFlag = CBool(BinaryResources.GetInt(0) And &HFF)

            Case 41
                ' In cases 41 and 42 the EQ pair set here may still be replaced by
                ' SetASCE7_SpecificCaseFactors when the earthquake flag is on, because that call
                ' runs last.
                CodeCase.FS_EQ.ValMax = BinaryResources.GetDouble(9)
                CodeCase.FS_EQ.ValMin = BinaryResources.GetDouble(9)
                OtherLoads = BinaryResources.GetDouble(9)
                LiveLoad = BinaryResources.GetDouble(8)
                AASHTO_EarthquakeFlag = CBool(BinaryResources.GetInt(0) And &HFF)

            Case 42
                OtherLoads = BinaryResources.GetDouble(9)
                LiveLoad = BinaryResources.GetDouble(8)
                CodeCase.FS_EQ.ValMax = BinaryResources.GetDouble(9)
                CodeCase.FS_EQ.ValMin = BinaryResources.GetDouble(9)
                AASHTO_EarthquakeFlag = CBool(BinaryResources.GetInt(0) And &HFF)

            Case 43
                OtherLoads = BinaryResources.GetDouble(CodeSeventeen)
                LiveLoad = BinaryResources.GetDouble(8)
                CodeCase.FS_EQ.ValMax = BinaryResources.GetDouble(8)
                CodeCase.FS_EQ.ValMin = BinaryResources.GetDouble(8)
                AASHTO_EarthquakeFlag = CBool(BinaryResources.GetInt(0) And &HFF)

            Case 44 To 61
                ' This range covers 44 through 61 inclusive. It reads both flags and sets all
                ' three local factors, then reseeds the "other" group like case 0, so these cases
                ' can end with uniform permanents and an ASCE7 hand-off together.
                flag = CBool(BinaryResources.GetInt(0) And &HFF)
                Temporal0 = BinaryResources.GetDouble(9)
                OtherLoads = BinaryResources.GetDouble(9)
                LiveLoad = BinaryResources.GetDouble(9)
                AASHTO_EarthquakeFlag = CBool(BinaryResources.GetInt(0) And &HFF)

                SetAASHTO_OtherLoads(CodeCase, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))

            Case 71
                ' Case 71 reads its permanent flag from resource integer 1, whereas the other
                ' cases read integer 0.
                flag = CBool(BinaryResources.GetInt(1) And &HFF)
                Temporal0 = BinaryResources.GetDouble(9)
                OtherLoads = BinaryResources.GetDouble(8)
                LiveLoad = BinaryResources.GetDouble(8)

                SetAASHTO_OtherLoads(CodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

        End Select

        ' The permanent stage runs after the Select, so it overwrites any permanent pair a case
        ' might try to set directly. Both branches write the same ten permanent pairs.
        If flag Then
            SetAASHTO_PermanentfactorsToValue(CodeCase, Temporal0)

        Else
            SetAASHTO_PermanentFactorsTable3_4_1_2and3(CodeCase)
        End If

        ' OtherLoads becomes the ValMax and LiveLoad the ValMin of each pair the transient helper
        ' writes. For example, OtherLoads 1.3 and LiveLoad 0.5 would give FS_LiveLoad 1.3/0.5.
        SetAASHTO_TransientLoads(CodeCase, OtherLoads, LiveLoad)

        If AASHTO_EarthquakeFlag Then
            ' Called last so it can override any pair written above. The AS1170Code switch given
            ' to this method is passed straight through.
            SetASCE7_SpecificCaseFactors(CodeCase, i, AS1170Code)
        End If

    End Sub

    ''' <summary>
    ''' Writes one Factor into both ValMax and ValMin of the ten permanent pairs: dead load, CR, DW,
    ''' DDRAG, EH, EL, ES, EV, PS and SH. This collapses each range to a single value, and transient
    ''' and "other" pairs are untouched. Example: Factor 1.25 gives DeadLoad 1.25/1.25 and EH
    ''' 1.25/1.25.
    ''' </summary>
    Public Sub SetAASHTO_PermanentfactorsToValue(ByRef CodeCase As SoilCodeCase, ByRef Factor As Double)

        CodeCase.FS_DeadLoad.ValMax = Factor
        CodeCase.FS_DeadLoad.ValMin = Factor
        CodeCase.FS_CR.ValMax = Factor
        CodeCase.FS_CR.ValMin = Factor
        CodeCase.FS_DW.ValMax = Factor
        CodeCase.FS_DW.ValMin = Factor
        CodeCase.FS_DDRAG.ValMax = Factor
        CodeCase.FS_DDRAG.ValMin = Factor
        CodeCase.FS_EH.ValMax = Factor
        CodeCase.FS_EH.ValMin = Factor
        CodeCase.FS_EL.ValMax = Factor
        CodeCase.FS_EL.ValMin = Factor
        CodeCase.FS_ES.ValMax = Factor
        CodeCase.FS_ES.ValMin = Factor
        CodeCase.FS_EV.ValMax = Factor
        CodeCase.FS_EV.ValMin = Factor
        CodeCase.FS_PS.ValMax = Factor
        CodeCase.FS_PS.ValMin = Factor
        CodeCase.FS_SH.ValMax = Factor
        CodeCase.FS_SH.ValMin = Factor


    End Sub
    ''' <summary>
    ''' This sub convert the Permanent Load factors in Strenght state combination according to the AASHTO code
    ''' </summary>
    ''' <param name="CodeCase">Case reference</param>
    Public Sub SetAASHTO_PermanentFactorsTable3_4_1_2and3(ByRef CodeCase As SoilCodeCase)

        'A1
        CodeCase.FS_DeadLoad.ValMax = BinaryResources.GetDouble(CodeFifty)
        ' Writes the same ten permanent pairs as SetAASHTO_PermanentfactorsToValue, but takes
        ' every value from fixed resource indices and reads no input other than CodeCase. Calling
        ' it again therefore restores the tabulated pairs.
        CodeCase.FS_DeadLoad.ValMin = BinaryResources.GetDouble(247)

        CodeCase.FS_CR.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_CR.ValMin = BinaryResources.GetDouble(8)

        'A2
        CodeCase.FS_DW.ValMax = BinaryResources.GetDouble(83)
        ' The DW minimum is read from the entry indexed by SteelGridCode, not from a numeric index
        ' like its neighbours.
        CodeCase.FS_DW.ValMin = BinaryResources.GetDouble(SteelGridCode)

        'B1
        CodeCase.FS_DDRAG.ValMax = BinaryResources.GetDouble(CodeFiftyTwo)
        CodeCase.FS_DDRAG.ValMin = BinaryResources.GetDouble(8)

        CodeCase.FS_EH.ValMax = BinaryResources.GetDouble(83)
        CodeCase.FS_EH.ValMin = BinaryResources.GetDouble(247)

        CodeCase.FS_EL.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_EL.ValMin = BinaryResources.GetDouble(9)

        'B1
        CodeCase.FS_ES.ValMax = BinaryResources.GetDouble(83)
        CodeCase.FS_ES.ValMin = BinaryResources.GetDouble(234)


        'B1 -2019
        CodeCase.FS_EV.ValMax = BinaryResources.GetDouble(888)
        CodeCase.FS_EV.ValMin = BinaryResources.GetDouble(247)

        CodeCase.FS_PS.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_PS.ValMin = BinaryResources.GetDouble(9)

        'B1-2019
        CodeCase.FS_SH.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_SH.ValMin = BinaryResources.GetDouble(9)

    End Sub

    ''' <summary>
    ''' Writes the permanent pairs from two caller gammas. The EXE pair is passed maximum then
    ''' minimum, but the EXH pair is passed minimum then maximum. Example: arguments (1.3, 0.9, 0.9,
    ''' 1.5) give DeadLoad 1.3/0.9 and EH 1.5/0.9.
    ''' </summary>
    Public Sub SetAASHTO_PermanentFactorsToValueASCE(ByRef CodeCase As SoilCodeCase, ByRef GammaMaxEXE As Double, ByRef GammaMinEXE As Double,
                                                     ByRef GammaMinEXH As Double, ByRef GammaMaxEXH As Double)

        CodeCase.FS_DeadLoad.ValMax = GammaMaxEXE
        CodeCase.FS_DeadLoad.ValMin = GammaMinEXE

        CodeCase.FS_CR.ValMax = GammaMaxEXE
        CodeCase.FS_CR.ValMin = GammaMinEXE

        CodeCase.FS_DW.ValMax = GammaMaxEXE
        CodeCase.FS_DW.ValMin = GammaMinEXE

        CodeCase.FS_DDRAG.ValMax = GammaMaxEXE
        ' The DDRAG minimum, and both values of EL, PS and SH, come from resources. These fields
        ' do not follow the gammas passed in.
        CodeCase.FS_DDRAG.ValMin = BinaryResources.GetDouble(8)

        CodeCase.FS_EH.ValMax = GammaMaxEXH
        CodeCase.FS_EH.ValMin = GammaMinEXH

        CodeCase.FS_EL.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_EL.ValMin = BinaryResources.GetDouble(9)

        CodeCase.FS_ES.ValMax = GammaMaxEXE
        CodeCase.FS_ES.ValMin = GammaMinEXE

        CodeCase.FS_EV.ValMax = GammaMaxEXE
        CodeCase.FS_EV.ValMin = GammaMinEXE

        CodeCase.FS_PS.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_PS.ValMin = BinaryResources.GetDouble(9)

        CodeCase.FS_SH.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_SH.ValMin = BinaryResources.GetDouble(9)


    End Sub

    ''' <summary>
    ''' This sub convert the Transient Load factors in Strenght state combination according to the AASHTO code
    ''' </summary>
    ''' <param name="CodeCase">Case reference</param>
    ''' <param name="MaxFactor">Factor</param>
    ''' <param name="MinFactor">Factor</param>
    Public Sub SetAASHTO_TransientLoads(ByRef CodeCase As SoilCodeCase, ByRef MaxFactor As Double, ByRef MinFactor As Double)

        ' Sets ValMax of each listed transient pair to MaxFactor and ValMin to MinFactor. It
        ' leaves EQ, WS, WL, TU, FR and the other group untouched. Snow and crane pairs are
        ' written last, so a caller that needs different snow or crane factors must write them
        ' after this call, as SetCanadianCaseFactors does.
        CodeCase.FS_LiveLoad.ValMax = MaxFactor
        CodeCase.FS_LiveLoad.ValMin = MinFactor
        CodeCase.FS_IM.ValMax = MaxFactor
        CodeCase.FS_IM.ValMin = MinFactor

        'B2
        CodeCase.FS_CE.ValMax = MaxFactor
        CodeCase.FS_CE.ValMin = MinFactor
        CodeCase.FS_BR.ValMax = MaxFactor
        CodeCase.FS_BR.ValMin = MinFactor
        CodeCase.FS_PL.ValMax = MaxFactor
        CodeCase.FS_PL.ValMin = MinFactor
        CodeCase.FS_LS.ValMax = MaxFactor
        CodeCase.FS_LS.ValMin = MinFactor
        ' Maxima and minima for WT through TH are written in two separate blocks, so a factor
        ' added to one block must also be added to the other.
        CodeCase.FS_WT.ValMax = MaxFactor
        CodeCase.FS_WV.ValMax = MaxFactor
        CodeCase.FS_FA_T.ValMax = MaxFactor
        CodeCase.FS_FA_C.ValMax = MaxFactor
        CodeCase.FS_FA_L.ValMax = MaxFactor
        CodeCase.FS_FA_B.ValMax = MaxFactor
        CodeCase.FS_BT_D.ValMax = MaxFactor
        CodeCase.FS_MR.ValMax = MaxFactor
        CodeCase.FS_MR_E.ValMax = MaxFactor
        CodeCase.FS_TH.ValMax = MaxFactor


        CodeCase.FS_WT.ValMin = MinFactor
        CodeCase.FS_WV.ValMin = MinFactor
        CodeCase.FS_FA_T.ValMin = MinFactor
        CodeCase.FS_FA_C.ValMin = MinFactor
        CodeCase.FS_FA_L.ValMin = MinFactor
        CodeCase.FS_FA_B.ValMin = MinFactor
        CodeCase.FS_BT_D.ValMin = MinFactor
        CodeCase.FS_MR.ValMin = MinFactor
        CodeCase.FS_MR_E.ValMin = MinFactor
        CodeCase.FS_TH.ValMin = MinFactor

        CodeCase.FS_SNOW.ValMax = MaxFactor
        CodeCase.FS_SNOW.ValMin = MinFactor
        CodeCase.FS_CRANE_DL.ValMax = MaxFactor
        CodeCase.FS_CRANE_DL.ValMin = MinFactor
        CodeCase.FS_CRANE_LL.ValMax = MaxFactor
        CodeCase.FS_CRANE_LL.ValMin = MinFactor

    End Sub

    ''' <summary>
    ''' This function Set several factors
    ''' </summary>
    Public Sub SetAASHTO_OtherLoads(ByRef CodeCase As SoilCodeCase, ByRef MinFactor As Double, ByRef MaxFactor As Double)

        ' The minimum is passed before the maximum. Example: (CodeCase, 0.5, 1.0) gives EQ, CT,
        ' CV, TU, SE, WL, WS, FR and the accidental secondary pair a maximum of 1.0 and a minimum
        ' of 0.5.
        CodeCase.FS_FR.ValMax = MaxFactor
        CodeCase.FS_FR.ValMin = MinFactor
        '
        '
        'B1
        '
        '
        CodeCase.FS_EQ.ValMax = MaxFactor
        CodeCase.FS_EQ.ValMin = MinFactor
        CodeCase.FS_Other.ValMax = MaxFactor
        CodeCase.FS_Other.ValMin = MinFactor

        'B1 -2019
        CodeCase.FS_CT.ValMax = MaxFactor
        CodeCase.FS_CT.ValMin = MinFactor

        'B1 -2019
        CodeCase.FS_CV.ValMax = MaxFactor
        CodeCase.FS_CV.ValMin = MinFactor

        '
        '
        'B1
        '
        CodeCase.FS_TU.ValMax = MaxFactor
        CodeCase.FS_TU.ValMin = MinFactor

        'B1-2019-Temperature Gradient
        CodeCase.FS_TG.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_TG.ValMin = MinFactor

        'SE
        CodeCase.FS_SE.ValMax = MaxFactor
        CodeCase.FS_SE.ValMin = MinFactor

        'B7

        'WA
        CodeCase.FS_WA.ValMax = MaxFactor
        CodeCase.FS_WA.ValMin = BinaryResources.GetDouble(9)

        'WL
        CodeCase.FS_WL.ValMax = MaxFactor
        CodeCase.FS_WL.ValMin = MinFactor

        'WS
        CodeCase.FS_WS.ValMax = MaxFactor
        CodeCase.FS_WS.ValMin = MinFactor

        CodeCase.FS_AccidentalSecondary.ValMax = MaxFactor
        CodeCase.FS_AccidentalSecondary.ValMin = MinFactor

    End Sub



    ''' <summary>
    ''' Builds one Canadian combination. It seeds the "other" group, WA and FR as the AASHTO builder
    ''' does, and sets local factors to defaults. A Select then changes some locals per case, and
    ''' the rest of the method writes every pair and scalar from those locals. CaseIndex 0 is
    ''' special. Other indices subtract a base read from resource integer CanadianCaseFactorA.
    ''' Example: with base B, CaseIndex B + 4 selects sub-case 4, and offsets outside 0 to 10 keep
    ''' all defaults.
    ''' </summary>
    Sub SetCanadianCaseFactors(ByRef CodeCase As SoilCodeCase, ByRef CaseIndex As Integer)

        Dim flagFS_Permanent, flag As Boolean
        Dim Temporal0 As Double = BinaryResources.GetDouble(9)
        Dim LoadFactorLL_Favors, LoadFactorLL, LoadFactorLv As Double
        Dim FS_LIVE_MAX As Double
        Dim F_EQ_LIVE_MAX As Double
        Dim FS_SNOW As Double
        Dim FS_WIND As Double
        Dim FS_CT_DESIGN As Double
        Dim FS_CT_CRANE As Double
        Dim FS_RES, FS_Water_Dr As Double

        'A1 to A4
        '
        'B1  crane lifting impacts, cranes on the ground or
        'supported on structure
        '

        SetAASHTO_OtherLoads(CodeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

        CodeCase.FS_WA.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_WA.ValMin = BinaryResources.GetDouble(9)
        CodeCase.FS_FR.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_FR.ValMin = BinaryResources.GetDouble(9)
        '
        LoadFactorLv = BinaryResources.GetDouble(8)
        ' These defaults hold for any local a sub-case does not assign, and they feed the writes
        ' after the Select.
        LoadFactorLL = BinaryResources.GetDouble(8)
        LoadFactorLL_Favors = BinaryResources.GetDouble(8)
        FS_SNOW = BinaryResources.GetDouble(8)
        FS_WIND = BinaryResources.GetDouble(8)
        F_EQ_LIVE_MAX = BinaryResources.GetDouble(8)
        FS_LIVE_MAX = BinaryResources.GetDouble(8)
        FS_CT_DESIGN = BinaryResources.GetDouble(8)
        FS_CT_CRANE = BinaryResources.GetDouble(8)
        FS_Water_Dr = BinaryResources.GetDouble(83)
        FS_RES = BinaryResources.GetDouble(247)


        Select Case CaseIndex
            Case 0
                ' Case 0 reads the permanent flag, reseeds the "other" group with a second
                ' resource pair, and changes the water-driving and resisting factors used later.
                flagFS_Permanent = CBool(BinaryResources.GetInt(0) And &HFF)
                Temporal0 = BinaryResources.GetDouble(9)
                SetAASHTO_OtherLoads(CodeCase, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                FS_Water_Dr = BinaryResources.GetDouble(9)
                FS_RES = BinaryResources.GetDouble(9)

            Case Else
                ' The base is read at call time, so the sub-case numbering follows resource data.
                ' If the base were itself 0, CaseIndex 0 would still go to the outer Case 0 first.
                Select Case CaseIndex - BinaryResources.GetInt(CanadianCaseFactorA)
                    Case 0
                        LoadFactorLL = BinaryResources.GetDouble(CodeFiftyTwo)
                        LoadFactorLL_Favors = BinaryResources.GetDouble(CodeFiftyTwo)

                    Case 1
                        LoadFactorLL = BinaryResources.GetDouble(CodeFifty)
                        LoadFactorLL_Favors = BinaryResources.GetDouble(247)
                        FS_SNOW = BinaryResources.GetDouble(9)
                        FS_WIND = BinaryResources.GetDouble(CodeTwentyTwo)

                    Case 2
                        LoadFactorLL = BinaryResources.GetDouble(CodeFifty)
                        LoadFactorLL_Favors = BinaryResources.GetDouble(247)
                        LoadFactorLv = BinaryResources.GetDouble(9)
                        FS_WIND = BinaryResources.GetDouble(CodeTwentyTwo)

                    Case 3
                        LoadFactorLL = BinaryResources.GetDouble(CodeFifty)
                        LoadFactorLL_Favors = BinaryResources.GetDouble(247)
                        LoadFactorLv = BinaryResources.GetDouble(CodeSeventeen)
                        FS_SNOW = BinaryResources.GetDouble(CodeSeventeen)
                        FS_WIND = BinaryResources.GetDouble(CodeFiftyTwo)

                    Case 4
                        LoadFactorLL = BinaryResources.GetDouble(9)
                        LoadFactorLL_Favors = BinaryResources.GetDouble(9)
                        F_EQ_LIVE_MAX = BinaryResources.GetDouble(9)
                        LoadFactorLv = BinaryResources.GetDouble(CodeSeventeen)
                        FS_SNOW = BinaryResources.GetDouble(1)

                    Case 5
                        LoadFactorLL = BinaryResources.GetDouble(CodeFifty)
                        LoadFactorLL_Favors = BinaryResources.GetDouble(247)
                        FS_LIVE_MAX = BinaryResources.GetDouble(83)
                        LoadFactorLv = BinaryResources.GetDouble(9)
                        FS_CT_DESIGN = BinaryResources.GetDouble(8)
                        FS_SNOW = BinaryResources.GetDouble(9)
                        FS_WIND = BinaryResources.GetDouble(CodeTwentyTwo)
                        ' Sub-cases 5 to 10 set flag. This enables the crane block at the end,
                        ' which writes CRANE_DL, CRANE_LL and CT from FS_CT_DESIGN, FS_LIVE_MAX
                        ' and FS_CT_CRANE.
                        flag = CBool(BinaryResources.GetInt(0) And &HFF)

                    Case 6
                        LoadFactorLL = BinaryResources.GetDouble(CodeFifty)
                        LoadFactorLL_Favors = BinaryResources.GetDouble(247)
                        FS_SNOW = BinaryResources.GetDouble(9)
                        FS_WIND = BinaryResources.GetDouble(CodeTwentyTwo)
                        LoadFactorLv = BinaryResources.GetDouble(83)
                        FS_LIVE_MAX = BinaryResources.GetDouble(9)
                        FS_CT_DESIGN = BinaryResources.GetDouble(8)
                        FS_SNOW = BinaryResources.GetDouble(9)
                        FS_WIND = BinaryResources.GetDouble(CodeTwentyTwo)
                        flag = CBool(BinaryResources.GetInt(0) And &HFF)

                    Case 7
                        LoadFactorLL = BinaryResources.GetDouble(CodeFifty)
                        LoadFactorLL_Favors = BinaryResources.GetDouble(247)
                        LoadFactorLv = BinaryResources.GetDouble(9)
                        FS_LIVE_MAX = BinaryResources.GetDouble(9)
                        LoadFactorLv = BinaryResources.GetDouble(9)
                        FS_CT_DESIGN = BinaryResources.GetDouble(8)
                        FS_SNOW = BinaryResources.GetDouble(83)
                        flag = CBool(BinaryResources.GetInt(0) And &HFF)

                    Case 8
                        LoadFactorLL = BinaryResources.GetDouble(CodeFifty)
                        LoadFactorLL_Favors = BinaryResources.GetDouble(247)
                        LoadFactorLv = BinaryResources.GetDouble(CodeSeventeen)
                        FS_SNOW = BinaryResources.GetDouble(CodeSeventeen)
                        FS_WIND = BinaryResources.GetDouble(CodeFiftyTwo)
                        FS_LIVE_MAX = BinaryResources.GetDouble(9)
                        FS_CT_DESIGN = BinaryResources.GetDouble(8)
                        flag = CBool(BinaryResources.GetInt(0) And &HFF)

                    Case 9
                        LoadFactorLL = BinaryResources.GetDouble(CodeFifty)
                        LoadFactorLL_Favors = BinaryResources.GetDouble(247)
                        FS_CT_CRANE = BinaryResources.GetDouble(9)
                        flag = CBool(BinaryResources.GetInt(0) And &HFF)

                    Case 10
                        LoadFactorLL = BinaryResources.GetDouble(9)
                        LoadFactorLL_Favors = BinaryResources.GetDouble(9)
                        F_EQ_LIVE_MAX = BinaryResources.GetDouble(9)
                        FS_LIVE_MAX = BinaryResources.GetDouble(CodeSeventeen)
                        FS_CT_DESIGN = BinaryResources.GetDouble(9)
                        FS_SNOW = BinaryResources.GetDouble(1)
                        flag = CBool(BinaryResources.GetInt(0) And &HFF)

                End Select
        End Select


        ' Only case 0 can set flagFS_Permanent, so every other index skips this uniform permanent
        ' call.
        If flagFS_Permanent Then
            SetAASHTO_PermanentfactorsToValue(CodeCase, Temporal0)
        End If

        ' FS_Water_Dr feeds the driving earth, at-rest and active factors and, two lines below,
        ' the water driving factor. It also becomes the EH maximum at the end of the method.
        CodeCase.F_DriveEarth = FS_Water_Dr
        CodeCase.FS_DriveAtRest = FS_Water_Dr
        CodeCase.FS_DriveActive = FS_Water_Dr
        '
        'F_RES
        '
        CodeCase.F_RES = BinaryResources.GetDouble(9) / FS_RES
        CodeCase.F_WaterDR = FS_Water_Dr

        ' The sub-case's chosen LL factors and Lv factor are stored as scalars here and are reused
        ' below for the dead load pair and the transient group.
        CodeCase.F_LP = LoadFactorLL

        CodeCase.F_LPfavor = LoadFactorLL_Favors
        CodeCase.F_LV = LoadFactorLv

        CodeCase.F_LVfavor = BinaryResources.GetDouble(8)
        ' CBool of an integer is True for any nonzero value, so these switches follow resource
        ' integers 1 and 0 directly.
        CodeCase.UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(1))
        CodeCase.UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(1))

        CodeCase.UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(0))


        '
        '
        'B2 Permanent loads
        '
        CodeCase.FS_DeadLoad.ValMax = LoadFactorLL
        CodeCase.FS_DeadLoad.ValMin = LoadFactorLL_Favors

        CodeCase.FS_CR.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_CR.ValMin = BinaryResources.GetDouble(8)

        CodeCase.FS_DW.ValMax = LoadFactorLL
        CodeCase.FS_DW.ValMin = LoadFactorLL_Favors

        CodeCase.FS_DDRAG.ValMax = LoadFactorLL
        CodeCase.FS_DDRAG.ValMin = BinaryResources.GetDouble(8)

        CodeCase.FS_EH.ValMax = BinaryResources.GetDouble(83)
        CodeCase.FS_EH.ValMin = BinaryResources.GetDouble(247)

        CodeCase.FS_EL.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_EL.ValMin = BinaryResources.GetDouble(9)

        CodeCase.FS_ES.ValMax = BinaryResources.GetDouble(83)
        CodeCase.FS_ES.ValMin = BinaryResources.GetDouble(247)

        CodeCase.FS_EV.ValMax = BinaryResources.GetDouble(83)
        CodeCase.FS_EV.ValMin = BinaryResources.GetDouble(247)

        CodeCase.FS_PS.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_PS.ValMin = BinaryResources.GetDouble(9)

        CodeCase.FS_SH.ValMax = BinaryResources.GetDouble(9)
        CodeCase.FS_SH.ValMin = BinaryResources.GetDouble(9)
        '
        '
        'B3
        '
        SetAASHTO_TransientLoads(CodeCase, LoadFactorLv, BinaryResources.GetDouble(8))

        ' F_EQ_LIVE_MAX is assigned only in sub-cases 4 and 10, so other cases keep the EQ maximum
        ' at its default resource value.
        CodeCase.FS_EQ.ValMax = F_EQ_LIVE_MAX
        CodeCase.FS_EQ.ValMin = BinaryResources.GetDouble(8)


        '
        '
        'B7
        '
        CodeCase.FS_SNOW.ValMax = FS_SNOW
        CodeCase.FS_SNOW.ValMin = BinaryResources.GetDouble(8)
        CodeCase.FS_WL.ValMax = FS_WIND
        CodeCase.FS_WL.ValMin = BinaryResources.GetDouble(8)
        CodeCase.FS_WS.ValMax = FS_WIND
        CodeCase.FS_WS.ValMin = BinaryResources.GetDouble(8)
        '
        '
        'B1 Earth Factors
        '
        '
        CodeCase.FS_EH.ValMax = FS_Water_Dr
        CodeCase.FS_EH.ValMin = FS_RES
        ' When flag is False, the crane pairs keep the transient helper's values. CT keeps what
        ' SetAASHTO_OtherLoads wrote: the seed, or case 0's reseed.
        If flag Then
            CodeCase.FS_CRANE_DL.ValMax = FS_CT_DESIGN
            CodeCase.FS_CRANE_DL.ValMin = BinaryResources.GetDouble(8)
            CodeCase.FS_CRANE_LL.ValMax = FS_LIVE_MAX
            CodeCase.FS_CRANE_LL.ValMin = BinaryResources.GetDouble(8)
            CodeCase.FS_CT.ValMax = FS_CT_CRANE
            CodeCase.FS_CT.ValMin = BinaryResources.GetDouble(8)
        End If

    End Sub

End Module
