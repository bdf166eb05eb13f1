Partial Module SoilCodeDefaults

    ' Case indexes of the CALTRANS 2019 abutments set (Set_CALTRANS_2019_ABUTMENTS): cases 0 to 3 are
    ' numbered there (Strength I, Service, Strength III, Strength II); the four cases it then names are
    ' numbered on from 4 in the order it fills them, and the set's ResetCases takes the last index (7),
    ' since ResetCases(n) makes cases 0 to n. No file gives these numbers: they follow that order.
    Private Enum DesignStandard
        Caltrans_PA_2019 = 7
    End Enum

    Private Enum Caltrans_CASES_General_Design_2014
        CALTRANS_2019_PA = 4
    End Enum

    Private Const GBH_USA_Temporary As Integer = 5
    Private Const PA_Extreme_Water As Integer = 6
    Private Const PA_Extreme_EQK As Integer = 7

End Module
