Partial Module SoilCodeDefaults

    ' General code modes that the default code sets name (SoilCodeSet.GeneralCodeMode, an index into
    ' CodeModes, which holds 15 modes). No file gives their numbers: they are numbered on in the order
    ' the sets name them (SoilCodeDefaults.11, .16, .19, .21), so that each name points at its own mode.
    Private Enum EDesignCodeMode
        SLO1 = 0
        CHLAD = 1
    End Enum

    Private Enum DefaultFsCode
        CanadianCSA_S6_19_NBCC_2015 = 2
    End Enum

    Private Enum GeneralCode
        ServiceWSD = 3
        Unkonwn = 4
        Fos_ASD = 5
    End Enum

    Private Enum SOIL_CODE_MODES
        LSD = 6
    End Enum

    ' The agency whose pile resistance factors a set takes; its value is the layer count handed to
    ' PileResistanceFactors(p). No file gives it: numbered from 0 (one agency named).
    Private Enum All_Agencies
        CALTRANS_2012_MODIFIED = 0
    End Enum

    ' The AREMA ASD load cases 1 to 15 that Set_AREMA_2020_Combs_ASD loops over and hands to
    ' SetAREMAcombonSet; no file gives their numbers: numbered from 0 in the order of their names.
    Private Enum PublicDefaultValues
        LoadCase_1_And_40Per_IMP_Or_Braking = 0
        LoadCase_15 = 14
    End Enum

End Module
