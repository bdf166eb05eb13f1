Partial Module SoilCodeDefaults

    ' FEM_GlobalMultiplierMode (the load combination form's GlobalComboBox index). The callers name
    ' only its first entry, the one set with UseGlobalMultiplierInParatie off; the other
    ' routines treat any mode above 0 as a global multiplier in use.
    Private Enum enFEM_GlobalMultiplierMode
        ''' <summary>
        ''' The only member has value 0. Each case below that stores it also sets
        ''' UseGlobalMultiplierInParatie to False, so the mode and the flag agree that no global
        ''' multiplier applies.
        ''' </summary>
        [Single] = 0
    End Enum

    ''' <summary>
    ''' Fills the load and partial factors of case a with preset values chosen by the view number b.
    ''' The Integer b is compared against SoilCodeCase.enView members, and neither a nor b is
    ''' replaced. Only the members each branch names are written. If b matches no Case, a keeps its
    ''' Name and factors, except for the earthquake reset before the Select and the dead-load
    ''' minimum after it.
    ''' </summary>
    Public Sub SetAREMALRFDLOADS(ByRef a As SoilCodeCase, ByRef b As Integer)
        ' Earthquake factors are cleared before the branch. Only EQ_Unfactored sets them back to
        ' 1, so every other view leaves F_EQ at 0 and FS_EQ at (0, 0).
        a.F_EQ = 0.0R
        a.FS_EQ.SetValues(0.0R, 0.0R)
        ' There is no Case Else. For example, an unlisted b leaves Name untouched, F_EQ at 0 and
        ' FS_DeadLoad.ValMin at 1.
        Select Case b
            ' In this case, transient groups take resource 4203, while permanent groups, earth and
            ' water terms take the CodeFiftyTwo resource.
            Case SoilCodeCase.enView.AASHTO_LRFD_9th
                a.Name = "AASHTO LRFD 9th Edition Service I"
                ' The helper is called before the per-group SetValues lines. Any group it touches
                ' that is also set below ends with the value from the later line.
                SetAASHTO_TransientLoads(a, BinaryResources.GetDouble(4203), 0.0R)
                ' The permanent-factor helper runs before the explicit CE and EH settings, so
                ' those two lines decide CE and EH whatever the helper wrote.
                SetAASHTO_PermanentfactorsToValue(a, BinaryResources.GetDouble(CodeFiftyTwo))
                a.FS_CE.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_EH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                ' FS_WA is the only group in this branch whose second argument is 1 rather than 0.
                a.FS_WA.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 1.0R)
                a.FS_WL.SetValues(0.0R, 0.0R)
                a.FS_WS.SetValues(0.0R, 0.0R)

                ' Bridge, centrifugal, vehicle, creep and both crane groups use the same 4203
                ' resource that was passed to the transient helper.
                a.FS_BR.SetValues(BinaryResources.GetDouble(4203), 0.0R)
                a.FS_CT.SetValues(BinaryResources.GetDouble(4203), 0.0R)
                a.FS_CV.SetValues(BinaryResources.GetDouble(4203), 0.0R)
                a.FS_CR.SetValues(BinaryResources.GetDouble(4203), 0.0R)
                a.FS_CRANE_DL.SetValues(BinaryResources.GetDouble(4203), 0.0R)
                a.FS_CRANE_LL.SetValues(BinaryResources.GetDouble(4203), 0.0R)
                ' The thermal groups TG, TU and TH are zeroed in this view. The seismic and DS3006
                ' views give them nonzero factors instead.
                a.FS_TG.SetValues(0.0R, 0.0R)
                a.FS_TU.SetValues(0.0R, 0.0R)
                a.FS_TH.SetValues(0.0R, 0.0R)

                a.FS_PS.SetValues(0.0R, 0.0R)
                a.FS_SH.SetValues(0.0R, 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_AccidentalPrimary.SetValues(0.0R, 0.0R)
                ' F_gSTAB is the literal 1 in every AASHTO-style branch. Only F_gDSTAB,
                ' F_DriveEarth and F_WaterDR vary between views.
                a.F_gSTAB = 1.0R
                a.F_gDSTAB = BinaryResources.GetDouble(CodeFiftyTwo)
                a.F_DriveEarth = BinaryResources.GetDouble(CodeFiftyTwo)
                a.F_WaterDR = BinaryResources.GetDouble(CodeFiftyTwo)
                ' Each AASHTO-style branch ends with this pair, so a preset never leaves a global
                ' multiplier switched on from an earlier selection.
                a.UseGlobalMultiplierInParatie = False
                a.FEM_GlobalMultiplierMode = enFEM_GlobalMultiplierMode.Single
            ' This case has the same group pattern as the previous view, but every nonzero factor,
            ' transient and permanent alike, comes from resource 239.
            Case SoilCodeCase.enView.AASHTO_LRFD_8th
                a.Name = "AASHTO LRFD 8th Edition Service I"
                ' Passing resource 239 for both helpers means transient and permanent groups share
                ' one factor in this view.
                SetAASHTO_TransientLoads(a, BinaryResources.GetDouble(239), 0.0R)
                SetAASHTO_PermanentfactorsToValue(a, BinaryResources.GetDouble(239))
                a.FS_CE.SetValues(BinaryResources.GetDouble(239), 0.0R)
                a.FS_EH.SetValues(BinaryResources.GetDouble(239), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_WA.SetValues(BinaryResources.GetDouble(239), 1.0R)
                a.FS_WL.SetValues(0.0R, 0.0R)
                a.FS_WS.SetValues(0.0R, 0.0R)

                a.FS_BR.SetValues(BinaryResources.GetDouble(239), 0.0R)
                a.FS_CT.SetValues(BinaryResources.GetDouble(239), 0.0R)
                a.FS_CV.SetValues(BinaryResources.GetDouble(239), 0.0R)
                a.FS_CR.SetValues(BinaryResources.GetDouble(239), 0.0R)
                a.FS_CRANE_DL.SetValues(BinaryResources.GetDouble(239), 0.0R)
                a.FS_CRANE_LL.SetValues(BinaryResources.GetDouble(239), 0.0R)
                a.FS_TG.SetValues(0.0R, 0.0R)
                a.FS_TU.SetValues(0.0R, 0.0R)
                a.FS_TH.SetValues(0.0R, 0.0R)

                a.FS_PS.SetValues(0.0R, 0.0R)
                a.FS_SH.SetValues(0.0R, 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_AccidentalPrimary.SetValues(0.0R, 0.0R)
                a.F_gSTAB = 1.0R
                a.F_gDSTAB = BinaryResources.GetDouble(239)
                a.F_DriveEarth = BinaryResources.GetDouble(239)
                a.F_WaterDR = BinaryResources.GetDouble(239)
                a.UseGlobalMultiplierInParatie = False
                a.FEM_GlobalMultiplierMode = enFEM_GlobalMultiplierMode.Single
            ' Unlike the service views, CE is zeroed, WA is the literal pair (1, 1), and WS takes
            ' the CodeFiftyTwo factor.
            Case SoilCodeCase.enView.UKNRA_CD622_ULSa
                a.Name = "NRA UK ULS Set A"
                SetAASHTO_TransientLoads(a, BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                SetAASHTO_PermanentfactorsToValue(a, BinaryResources.GetDouble(CodeFiftyTwo))
                ' CE is set after the permanent helper, so it stays 0 even if the helper gave it a
                ' factor.
                a.FS_CE.SetValues(0.0R, 0.0R)
                a.FS_EH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_WA.SetValues(1.0R, 1.0R)
                a.FS_WL.SetValues(0.0R, 0.0R)
                a.FS_WS.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)

                a.FS_BR.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CT.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CV.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CR.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_DL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_LL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_TG.SetValues(0.0R, 0.0R)
                a.FS_TU.SetValues(0.0R, 0.0R)
                a.FS_TH.SetValues(0.0R, 0.0R)

                a.FS_PS.SetValues(0.0R, 0.0R)
                a.FS_SH.SetValues(0.0R, 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_AccidentalPrimary.SetValues(0.0R, 0.0R)
                a.F_gSTAB = 1.0R
                a.F_gDSTAB = BinaryResources.GetDouble(CodeFiftyTwo)
                a.F_DriveEarth = BinaryResources.GetDouble(CodeFiftyTwo)
                a.F_WaterDR = BinaryResources.GetDouble(CodeFiftyTwo)
                a.UseGlobalMultiplierInParatie = False
                a.FEM_GlobalMultiplierMode = enFEM_GlobalMultiplierMode.Single
            ' Set B differs from Set A in several places. WA is zeroed, WL uses CodeFiftyTwo, WS
            ' uses the CodeSeventeen resource, SH is nonzero and F_WaterDR is the literal 1.
            Case SoilCodeCase.enView.UKNRA_CD622_ULSb
                a.Name = "NRA UK ULS Set B"
                SetAASHTO_TransientLoads(a, BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                SetAASHTO_PermanentfactorsToValue(a, BinaryResources.GetDouble(CodeFiftyTwo))
                a.FS_CE.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_EH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                ' WA is (0, 0) here, so water action drops out of this view entirely, including
                ' the second argument that Set A gives as 1.
                a.FS_WA.SetValues(0.0R, 0.0R)
                a.FS_WL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                ' WS is the one group in this branch that reads the CodeSeventeen resource instead
                ' of CodeFiftyTwo.
                a.FS_WS.SetValues(BinaryResources.GetDouble(CodeSeventeen), 0.0R)

                a.FS_BR.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CT.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CV.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CR.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_DL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_LL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_TG.SetValues(0.0R, 0.0R)
                a.FS_TU.SetValues(0.0R, 0.0R)
                a.FS_TH.SetValues(0.0R, 0.0R)

                a.FS_PS.SetValues(0.0R, 0.0R)
                ' Shrinkage carries a factor here, while PS stays 0.
                a.FS_SH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_AccidentalPrimary.SetValues(0.0R, 0.0R)
                a.F_gSTAB = 1.0R
                a.F_gDSTAB = BinaryResources.GetDouble(CodeFiftyTwo)
                a.F_DriveEarth = BinaryResources.GetDouble(CodeFiftyTwo)
                ' Water driving takes the literal 1 here, while earth driving and destabilising
                ' keep the CodeFiftyTwo factor.
                a.F_WaterDR = 1.0R
                a.UseGlobalMultiplierInParatie = False
                a.FEM_GlobalMultiplierMode = enFEM_GlobalMultiplierMode.Single
            ' In the seismic view, BR and every wind and water group are zeroed. Thermal, PS and
            ' SH groups get the CodeFiftyTwo factor.
            Case SoilCodeCase.enView.AASHTO_LRFD9th_Seismic
                a.Name = "AASHTO LRFD 9th Edition Extreme I"
                SetAASHTO_TransientLoads(a, BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                SetAASHTO_PermanentfactorsToValue(a, BinaryResources.GetDouble(CodeFiftyTwo))
                a.FS_CE.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_EH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_WA.SetValues(0.0R, 0.0R)
                a.FS_WL.SetValues(0.0R, 0.0R)
                a.FS_WS.SetValues(0.0R, 0.0R)

                ' BR is the only vehicle-type group zeroed in this view. CT and CV keep their
                ' factor.
                a.FS_BR.SetValues(0.0R, 0.0R)
                a.FS_CT.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CV.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CR.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_DL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_LL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                ' TG, TU and TH become nonzero only in the seismic and DS3006 views.
                a.FS_TG.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_TU.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_TH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)

                ' PS and SH are both factored here, unlike the service views, where both are 0.
                a.FS_PS.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_SH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_AccidentalPrimary.SetValues(0.0R, 0.0R)
                a.F_gSTAB = 1.0R
                a.F_gDSTAB = BinaryResources.GetDouble(CodeFiftyTwo)
                a.F_DriveEarth = BinaryResources.GetDouble(CodeFiftyTwo)
                ' F_WaterDR is 1 here but uses the CodeFiftyTwo resource in the Extreme view that
                ' follows.
                a.F_WaterDR = 1.0R
                a.UseGlobalMultiplierInParatie = False
                a.FEM_GlobalMultiplierMode = enFEM_GlobalMultiplierMode.Single
            ' This case matches Set A for the CE, WA and WS settings, but also factors the
            ' thermal, PS and SH groups like the seismic view.
            Case SoilCodeCase.enView.UKNRA_CD622_Seismic
                a.Name = "NRA UK Extreme"
                SetAASHTO_TransientLoads(a, BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                SetAASHTO_PermanentfactorsToValue(a, BinaryResources.GetDouble(CodeFiftyTwo))
                a.FS_CE.SetValues(0.0R, 0.0R)
                a.FS_EH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_WA.SetValues(1.0R, 1.0R)
                a.FS_WL.SetValues(0.0R, 0.0R)
                a.FS_WS.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)

                a.FS_BR.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CT.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CV.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CR.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_DL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_LL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_TG.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_TU.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_TH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)

                a.FS_PS.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_SH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_AccidentalPrimary.SetValues(0.0R, 0.0R)
                a.F_gSTAB = 1.0R
                a.F_gDSTAB = BinaryResources.GetDouble(CodeFiftyTwo)
                a.F_DriveEarth = BinaryResources.GetDouble(CodeFiftyTwo)
                a.F_WaterDR = BinaryResources.GetDouble(CodeFiftyTwo)
                a.UseGlobalMultiplierInParatie = False
                a.FEM_GlobalMultiplierMode = enFEM_GlobalMultiplierMode.Single
            ' This is the one branch that does not call SetAASHTO_TransientLoads. Any transient
            ' group that the helper would set, and that is not listed here, keeps the value a
            ' already held.
            Case SoilCodeCase.enView.A3006_2023_ULS_SLS
                a.Name = "DS3006 (2023) SLS + ULS"
                ' Only the permanent helper runs, followed by explicit settings for CE, EH, the
                ' wind and water groups, the vehicle and crane groups, thermal, PS and SH.
                SetAASHTO_PermanentfactorsToValue(a, BinaryResources.GetDouble(CodeFiftyTwo))
                a.FS_CE.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_EH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_WA.SetValues(0.0R, 0.0R)
                a.FS_WL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                ' As in Set B, WS reads CodeSeventeen while WL uses CodeFiftyTwo and WA is zeroed.
                a.FS_WS.SetValues(BinaryResources.GetDouble(CodeSeventeen), 0.0R)

                a.FS_BR.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CT.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CV.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CR.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_DL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_LL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_TG.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_TU.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_TH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)

                a.FS_PS.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_SH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_AccidentalPrimary.SetValues(0.0R, 0.0R)
                a.F_gSTAB = 1.0R
                a.F_gDSTAB = BinaryResources.GetDouble(CodeFiftyTwo)
                a.F_DriveEarth = BinaryResources.GetDouble(CodeFiftyTwo)
                a.F_WaterDR = 1.0R
                a.UseGlobalMultiplierInParatie = False
                a.FEM_GlobalMultiplierMode = enFEM_GlobalMultiplierMode.Single
            ' Every factor here is a literal 0 or 1, so this view needs no resource lookup.
            Case SoilCodeCase.enView.EQ_Unfactored
                ' Name comes from TextDecoder rather than a literal string.
                a.Name = TextDecoder.Decode("", 60528)
                SetAASHTO_TransientLoads(a, 1.0R, 0.0R)
                SetAASHTO_PermanentfactorsToValue(a, 1.0R)
                a.FS_CE.SetValues(0.0R, 0.0R)
                a.FS_EH.SetValues(1.0R, 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_WA.SetValues(1.0R, 1.0R)
                a.FS_WL.SetValues(0.0R, 0.0R)
                a.FS_WS.SetValues(0.0R, 0.0R)
                ' These two lines override the clearing at the top of the method. The view leaves
                ' FS_EQ at (1, 1) and F_EQ at 1, the only path where they are nonzero.
                a.FS_EQ.SetValues(1.0R, 1.0R)
                a.F_EQ = 1.0R

                a.FS_BR.SetValues(0.0R, 0.0R)
                a.FS_CT.SetValues(0.0R, 0.0R)
                a.FS_CV.SetValues(0.0R, 0.0R)
                ' CR and both crane groups keep factor 1, while BR, CT and CV are 0.
                a.FS_CR.SetValues(1.0R, 0.0R)
                a.FS_CRANE_DL.SetValues(1.0R, 0.0R)
                a.FS_CRANE_LL.SetValues(1.0R, 0.0R)
                a.FS_TG.SetValues(0.0R, 0.0R)
                a.FS_TU.SetValues(0.0R, 0.0R)
                a.FS_TH.SetValues(0.0R, 0.0R)

                a.FS_PS.SetValues(0.0R, 0.0R)
                a.FS_SH.SetValues(0.0R, 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_AccidentalPrimary.SetValues(0.0R, 0.0R)
                a.F_gSTAB = 1.0R
                ' Stabilising, destabilising, earth driving and water driving all equal 1, so no
                ' side of the balance is scaled.
                a.F_gDSTAB = 1.0R
                a.F_DriveEarth = 1.0R
                a.F_WaterDR = 1.0R
                a.UseGlobalMultiplierInParatie = False
                a.FEM_GlobalMultiplierMode = enFEM_GlobalMultiplierMode.Single
            ' This view has the same group pattern as the 9th-edition service view, but every
            ' nonzero factor reads CodeFiftyTwo instead of 4203.
            Case SoilCodeCase.enView.Strength_I
                a.Name = TextDecoder.Decode("", 57835)
                SetAASHTO_TransientLoads(a, BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                SetAASHTO_PermanentfactorsToValue(a, BinaryResources.GetDouble(CodeFiftyTwo))
                a.FS_CE.SetValues(0.0R, 0.0R)
                a.FS_EH.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_WA.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 1.0R)
                a.FS_WL.SetValues(0.0R, 0.0R)
                a.FS_WS.SetValues(0.0R, 0.0R)

                a.FS_BR.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CT.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CV.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CR.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_DL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_LL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_TG.SetValues(0.0R, 0.0R)
                a.FS_TU.SetValues(0.0R, 0.0R)
                a.FS_TH.SetValues(0.0R, 0.0R)

                a.FS_PS.SetValues(0.0R, 0.0R)
                a.FS_SH.SetValues(0.0R, 0.0R)
                ' FS_Other and FS_AccidentalPrimary are each set twice in a row. The later
                ' SetValues call is the one that remains.
                a.FS_Other.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_AccidentalPrimary.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_AccidentalPrimary.SetValues(0.0R, 0.0R)
                a.F_gSTAB = 1.0R
                a.F_gDSTAB = BinaryResources.GetDouble(CodeFiftyTwo)
                a.F_DriveEarth = BinaryResources.GetDouble(CodeFiftyTwo)
                a.F_WaterDR = BinaryResources.GetDouble(CodeFiftyTwo)
                a.UseGlobalMultiplierInParatie = False
                a.FEM_GlobalMultiplierMode = enFEM_GlobalMultiplierMode.Single
            ' Most factors here read the ExcavateSlopeCode resource. CR and the crane groups
            ' instead use CodeFiftyTwo, and CT and CV are zeroed.
            Case SoilCodeCase.enView.Strength_II
                a.Name = TextDecoder.Decode("", 62981)
                ' Transient and permanent helpers both receive the ExcavateSlopeCode value, so
                ' those groups share one factor in this view.
                SetAASHTO_TransientLoads(a, BinaryResources.GetDouble(ExcavateSlopeCode), 0.0R)
                SetAASHTO_PermanentfactorsToValue(a, BinaryResources.GetDouble(ExcavateSlopeCode))
                a.FS_CE.SetValues(0.0R, 0.0R)
                a.FS_EH.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), 0.0R)
                a.FS_Other.SetValues(0.0R, 0.0R)
                a.FS_WA.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), 1.0R)
                a.FS_WL.SetValues(0.0R, 0.0R)
                ' WS is factored in this view, while it is 0 in Strength_I.
                a.FS_WS.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), 0.0R)

                a.FS_BR.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), 0.0R)
                a.FS_CT.SetValues(0.0R, 0.0R)
                a.FS_CV.SetValues(0.0R, 0.0R)
                ' These three groups read CodeFiftyTwo, which makes them the exceptions to this
                ' branch's ExcavateSlopeCode factor.
                a.FS_CR.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_DL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_CRANE_LL.SetValues(BinaryResources.GetDouble(CodeFiftyTwo), 0.0R)
                a.FS_TG.SetValues(0.0R, 0.0R)
                a.FS_TU.SetValues(0.0R, 0.0R)
                a.FS_TH.SetValues(0.0R, 0.0R)

                a.FS_PS.SetValues(0.0R, 0.0R)
                a.FS_SH.SetValues(0.0R, 0.0R)
                ' Unlike Strength_I, FS_Other and FS_AccidentalPrimary keep a nonzero factor,
                ' because nothing later in this branch resets them.
                a.FS_Other.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), 0.0R)
                a.FS_AccidentalPrimary.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), 0.0R)
                a.F_gSTAB = 1.0R
                a.F_gDSTAB = BinaryResources.GetDouble(ExcavateSlopeCode)
                a.F_DriveEarth = BinaryResources.GetDouble(ExcavateSlopeCode)
                a.F_WaterDR = BinaryResources.GetDouble(ExcavateSlopeCode)
                a.UseGlobalMultiplierInParatie = False
                a.FEM_GlobalMultiplierMode = enFEM_GlobalMultiplierMode.Single
            ' The AREMA branches hand all group factors to SetAREMAGROUP_I_ASD as eleven literal
            ' or resource values. This method sets neither UseGlobalMultiplierInParatie nor
            ' FEM_GlobalMultiplierMode in them.
            Case SoilCodeCase.enView.AREMA_2024_ASD_GroupI_Normal
                a.Name = "AREMA Group I ASD Earth pressure (Eh)"
                ' This view sets no overstress members, so HasOverstress and Overstress keep
                ' whatever a already held.
                SetAREMAGROUP_I_ASD(a, 0.0R, 0.0R, 1.0R, 0.0R, 1.0R, 0.0R, 0.0R, 1.0R, 0.0R, 0.0R, 0.0R)
            Case SoilCodeCase.enView.AREMA_2024_ASD_GroupI_Overstress
                a.Name = "AREMA Group I ASD Earth pressure (Wind)"
                ' This call differs from Group I Normal's in its first and third arguments: 1 and
                ' 0 here, 0 and 1 there.
                SetAREMAGROUP_I_ASD(a, 1.0R, 0.0R, 0.0R, 0.0R, 1.0R, 0.0R, 0.0R, 0.0R, 0.0R, 0.0R, 0.0R)
                ' Overstress is stored even though HasOverstress is set to False. Both are written
                ' in every AREMA branch from here on.
                a.HasOverstress = False
                a.Overstress = BinaryResources.GetDouble(CodeFifty)
            Case SoilCodeCase.enView.AREMA_2024_ASD_GroupII_Nsym
                a.Name = "AREMA Group II ASD Earth pressure (Eh)"
                ' The first argument here comes from the CodeSeventeen resource. This is the only
                ' place, together with Extreme_Wind, where an AREMA call passes a resource value
                ' rather than a literal.
                SetAREMAGROUP_I_ASD(a, BinaryResources.GetDouble(CodeSeventeen), 1.0R, 1.0R, 0.0R, 1.0R, 1.0R, 0.0R, 1.0R, 0.0R, 1.0R, 0.0R)
                a.HasOverstress = False
                a.Overstress = BinaryResources.GetDouble(CodeFifty)
            ' This call differs from Group I Normal's by a 1 in the seventh argument, and it adds
            ' the CodeFifty overstress value.
            Case SoilCodeCase.enView.AREMA_2024_ASD_GroupII_Overstress
                a.Name = "AREMA Group II ASD Earth pressure over"
                SetAREMAGROUP_I_ASD(a, 0.0R, 0.0R, 1.0R, 0.0R, 1.0R, 0.0R, 1.0R, 1.0R, 0.0R, 0.0R, 0.0R)
                a.HasOverstress = False
                a.Overstress = BinaryResources.GetDouble(CodeFifty)
            ' From this view on, Overstress reads CodeFiftyTwo instead of CodeFifty, except in
            ' Construction_Other.
            Case SoilCodeCase.enView.AREMA_2024_ASD_Extreme_Eq
                a.Name = "AREMA Extreme ASD Earth pressure (Eh)"
                SetAREMAGROUP_I_ASD(a, 1.0R, 0.0R, 0.0R, 0.0R, 1.0R, 0.0R, 1.0R, 0.0R, 0.0R, 0.0R, 0.0R)
                a.HasOverstress = False
                a.Overstress = BinaryResources.GetDouble(CodeFiftyTwo)
            Case SoilCodeCase.enView.AREMA_2024_ASD_Extreme_Wind
                a.Name = "AREMA ASD Extreme Wind over. Earth pressure"
                ' This call sets the most arguments to 1 of any AREMA branch, and it starts with
                ' the CodeSeventeen value.
                SetAREMAGROUP_I_ASD(a, BinaryResources.GetDouble(CodeSeventeen), 1.0R, 1.0R, 0.0R, 1.0R, 1.0R, 1.0R, 1.0R, 0.0R, 1.0R, 0.0R)
                a.HasOverstress = False
                a.Overstress = BinaryResources.GetDouble(CodeFiftyTwo)
            Case SoilCodeCase.enView.AREMA_2024_ASD_Construction_Eh
                a.Name = "AREMA ASD Construction (Eh)"
                ' This is the only AREMA call with 1 in the ninth argument.
                SetAREMAGROUP_I_ASD(a, 0.0R, 0.0R, 1.0R, 0.0R, 1.0R, 0.0R, 0.0R, 1.0R, 1.0R, 0.0R, 0.0R)
                a.HasOverstress = False
                a.Overstress = BinaryResources.GetDouble(CodeFiftyTwo)
            Case SoilCodeCase.enView.AREMA_2024_ASD_Construction_Wind
                a.Name = "AREMA ASD Construction (Wind, Eh)"
                ' The argument list matches the Group I Overstress view. Only Name and the
                ' CodeFiftyTwo overstress resource differ.
                SetAREMAGROUP_I_ASD(a, 1.0R, 0.0R, 0.0R, 0.0R, 1.0R, 0.0R, 0.0R, 1.0R, 0.0R, 0.0R, 0.0R)
                a.HasOverstress = False
                a.Overstress = BinaryResources.GetDouble(CodeFiftyTwo)
            ' Name is decoded by TextDecoder, as in the EQ_Unfactored, Strength_I and Strength_II
            ' branches.
            Case SoilCodeCase.enView.AREMA_2024_ASD_Construction_Other
                a.Name = TextDecoder.Decode("", 62966)
                ' This is the only AREMA call with 1 in the fourth argument.
                SetAREMAGROUP_I_ASD(a, 1.0R, 0.0R, 0.0R, 1.0R, 1.0R, 0.0R, 0.0R, 0.0R, 0.0R, 0.0R, 0.0R)
                a.HasOverstress = False
                ' Overstress here reads resource 83, which no other branch uses.
                a.Overstress = BinaryResources.GetDouble(83)
        End Select
        ' This runs after the Select for every b, matched or not. It forces the dead-load minimum
        ' to 1 whatever a branch or helper left in it.
        a.FS_DeadLoad.ValMin = 1.0R
    End Sub

End Module
