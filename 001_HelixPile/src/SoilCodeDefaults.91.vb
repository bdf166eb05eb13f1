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

    ' The first and last AREMA ASD load cases that Set_AREMA_2020_Combs_ASD loops over and hands to
    ' SetAREMAcombonSet (whose SetAREMALRFDLOADS fills a case by its SoilCodeCase.enView code): the
    ' AREMA ASD codes there run from Group I normal to the last construction case.
    Private Enum PublicDefaultValues
        LoadCase_1_And_40Per_IMP_Or_Braking = SoilCodeCase.enView.AREMA_2024_ASD_GroupI_Normal
        LoadCase_15 = SoilCodeCase.enView.AREMA_2024_ASD_Construction_Other
    End Enum

End Module

Partial Module SoilCodeDefaults

    ''' <summary>
    ''' The load and resistance factors of a soil code case, by name, in the order the case holds them.
    ''' </summary>
    Public Function SoilCodeCaseFactors(ByRef C As SoilCodeCase) As List(Of KeyValuePair(Of String, Double))
        Dim L As New List(Of KeyValuePair(Of String, Double))
        L.Add(New KeyValuePair(Of String, Double)("F_Fr", C.F_Fr))
        L.Add(New KeyValuePair(Of String, Double)("F_C", C.F_C))
        L.Add(New KeyValuePair(Of String, Double)("F_Su", C.F_Su))
        L.Add(New KeyValuePair(Of String, Double)("F_LV", C.F_LV))
        L.Add(New KeyValuePair(Of String, Double)("F_LP", C.F_LP))
        L.Add(New KeyValuePair(Of String, Double)("F_LVfavor", C.F_LVfavor))
        L.Add(New KeyValuePair(Of String, Double)("F_LPfavor", C.F_LPfavor))
        L.Add(New KeyValuePair(Of String, Double)("F_EQ", C.F_EQ))
        L.Add(New KeyValuePair(Of String, Double)("F_Wall", C.F_Wall))
        L.Add(New KeyValuePair(Of String, Double)("F_gSTAB", C.F_gSTAB))
        L.Add(New KeyValuePair(Of String, Double)("F_gDSTAB", C.F_gDSTAB))
        L.Add(New KeyValuePair(Of String, Double)("F_RES", C.F_RES))
        L.Add(New KeyValuePair(Of String, Double)("F_WaterDR", C.F_WaterDR))
        L.Add(New KeyValuePair(Of String, Double)("F_WaterRES", C.F_WaterRES))
        L.Add(New KeyValuePair(Of String, Double)("F_HYDgSTAB", C.F_HYDgSTAB))
        L.Add(New KeyValuePair(Of String, Double)("F_HYDgDST", C.F_HYDgDST))
        L.Add(New KeyValuePair(Of String, Double)("F_DriveEarth", C.F_DriveEarth))
        Return L
    End Function

    ''' <summary>
    ''' Adds the factors of one case of the code set to a wall's calculation report; the soil
    ''' reinforcement factors too when the section has soil reinforcements (or such supports).
    ''' </summary>
    Public Sub GenerateSoilCode_toXML(ByRef Code As SoilCodeSet, ByVal CaseIndex As Integer, ByRef Report As FormulaFormatting.FractionBuilder,
                                      ByVal HasSoilReinforcements As Boolean, ByVal HasSoilReinforcementSupports As Boolean)
        If Code Is Nothing OrElse Report Is Nothing Then Exit Sub
        Dim C As SoilCodeCase = Code.Cases(CaseIndex)
        Report.Add_SimpleText("Soil code: " & Code.Name)
        For Each Factor As KeyValuePair(Of String, Double) In SoilCodeCaseFactors(C)
            Report.Add_SimpleEqual(Factor.Key, "=", CStr(Factor.Value), "")
        Next
        If HasSoilReinforcements Or HasSoilReinforcementSupports Then
            Report.Add_SimpleEqual("F_Qskin", "=", CStr(C.F_Qskin), "")
            Report.Add_SimpleEqual("F_QskinNails", "=", CStr(C.F_QskinNails), "")
            Report.Add_SimpleEqual("F_QskinNailsTests", "=", CStr(C.F_QskinNailsTests), "")
        End If
    End Sub

End Module
