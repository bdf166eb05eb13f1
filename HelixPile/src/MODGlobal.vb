' Codes that the settlement analysis names through the module names of its older version.

Module MODGlobal
    ''' Helical_Pile.GeneralType: 1 is a helical pile (as reading an isHelical file sets it); the
    ''' auger-built column without tension capacity is type 2, the stone column whose shaft tension
    ''' the settlement analysis sets to zero (HelicalPileGeometryType.X_StoneColumn).
    Public Enum HPgeneralType As Integer
        HelicalPile = 1
        HPL_HELICAL = 1
        HPL_AUGER = 2
    End Enum
End Module

Module MODsettlementAnalysis
    ''' Helical_Analysis_Settings.SettlementAnalysisCurves: the p-y spring approach (0, the default)
    ''' or the O'Neill-Reese curves (1), as the newer pile analysis reads them.
    Public Enum SettlementShapeCurveMethods As Integer
        PySpringApproach = 0
        OneilReese = 1
    End Enum
End Module
