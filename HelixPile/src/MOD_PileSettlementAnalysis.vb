Partial Module MOD_PileSettlementAnalysis
    ''' <summary>
    ''' When False, the lateral runs and the second ratio pass are skipped, but downdrag and wave
    ''' loads are still generated for each active stage.
    ''' </summary>
    Public EnableLateralPileAnalysis As Boolean = True

    ''' Helical_Analysis_Settings.TXdotMethod (the TexasConeMethod_ codes).
    Public Enum Texas_Cone_Type As Integer
        Original_N_TxD = 0
        Salman = 1
        Salman_2024 = 2
    End Enum
    ''' Footing.VerticalGroupMode: default approach (0), user factors (1), Poulos and Davis charts (2), as the reports word them.
    Public Enum FootingGroupMode As Integer
        Group_using_Z = 0
        User_defined_py_pz = 1
        Poulos_elastic_theory = 2
    End Enum
    ''' Code_Selected of the reinforced concrete solvers: EC2 is 0 and ACI is 2, as the slab strips and pile sections set it.
    Public Enum ASDdesignMethod As Integer
        EC2 = 0
        ACI = 2
    End Enum
    ''' Helical_Analysis_Settings.PlugAnalysisMethod: the automatic method (0, the default) keeps the 1.25 factor, user Kp mode (1) uses PlugKfactor.
    Public Enum MethodPlug As Integer
        AutomaticUserFactor = 0
        UserInputKp = 1
    End Enum
    ''' Helical_Pile.GeneralType of a plain pile (0) and of a stone column (2, the type whose
    ''' support form fills the stone column grid).
    Public Enum HelicalPileGeometryType As Integer
        RegularPile = 0
        X_StoneColumn = 2
    End Enum
    ''' Helical_Pile.PileInstallMethod codes by install (as GetPileTypeDescription names them:
    ''' -1 helical, 1 drilled, 2 driven, 5 CFA).
    Public Enum PileInstallMethodType As Integer
        TorqueDown = -1
        Drilled = 1
        DrivenOpen = 2
        Cast_in_place_pile_using_hollow_stem_auger = 5
    End Enum
    ''' The augered, grouted install: the CFA code.
    Public Enum PileInstallType As Integer
        Augered_grout = PileInstallMethodType.Cast_in_place_pile_using_hollow_stem_auger
    End Enum
    ''' Helical_Pile.PileTipPlugCondition: 0 plugged (1 unplugged, 2 calculated, as the settings table words them).
    Public Enum PileTipPlugConditionType As Integer
        Plugged = 0
    End Enum
End Module
