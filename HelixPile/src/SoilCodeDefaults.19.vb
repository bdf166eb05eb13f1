Option Compare Text

Partial Module SoilCodeDefaults

    '------------------------------------------------------------------------------
    '       SET CODE CONTROL PARAMETERS
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    '       PAS 8810:2016
    '------------------------------------------------------------------------------
    Public Sub Set_PAS8810_2016_Standard(ByRef SActive As SoilCodeSet)
        With SActive
            .ResetCases(3)
            .Name = "PAS8810 Standard"


            .HasGeneralCodeMode = False
            .GeneralCodeMode = GeneralCode.ServiceWSD

            'Strength Calibrated EC7
            Dim DA1_1 As Integer = 1
            'Service Load Testing Case
            'Service Creep Testing Case
            Const ServCase As Integer = 1
            .Cases(ServCase).Name = "Service"
            .Cases(ServCase).Description = "Service Sigma Allowable"

            .Cases(ServCase).F_C = 1     'Fos Load Testing Bearing
            .Cases(ServCase).F_Fr = 1
            .Cases(ServCase).F_Su = 1
            .Cases(ServCase).F_EQ = 1
            .Cases(ServCase).F_LP = 1
            .Cases(ServCase).F_LV = 0.6
            .Cases(ServCase).F_ANCH_P = 1
            .Cases(ServCase).F_ANCH_T = 1
            .Cases(ServCase).F_Wall = 1
            .Cases(ServCase).F_gDSTAB = 1
            .Cases(ServCase).F_gSTAB = 0.9
            .Cases(ServCase).F_RES = 1
            .Cases(ServCase).F_WaterDR = 1
            .Cases(ServCase).F_WaterRES = 1
            .Cases(ServCase).F_HYDgDST = 1
            .Cases(ServCase).F_HYDgSTAB = 0.9
            .Cases(ServCase).F_DriveEarth = 1
            .Cases(ServCase).UseGlobalMultiplierInParatie = False
            .Cases(ServCase).F_LPfavor = 1
            .Cases(ServCase).F_LVfavor = 0.6
            .Cases(ServCase).UseWallFS = False
            .Cases(ServCase).AllowFSgeoUSER = False
            .Cases(ServCase).IsService = True

            .Cases(ServCase).F_Qskin = .Cases(ServCase).F_Su
            .Cases(ServCase).F_QskinNails = .Cases(ServCase).F_Qskin
            .Cases(DA1_1).F_CnailM = 1       'Used for Soil Nails Test Load
            .Cases(DA1_1).F_FrNailM = 1       'Used for Soil Nails Test Load
            .Cases(DA1_1).F_SuNailM = 1       'Used for Soil Nails Test Load
            .Cases(DA1_1).F_PL = 1       'Used for Soil Nails Test Load
            .Cases(DA1_1).F_EksB = 1       'Used for Soil Nails Test Load

            'Reduce the Number of Combinations
            .RedimPileResistanceCases(3, 3)

            Dim PRFAC As New PileResistanceFactors(1)
            PRFAC.SetDefaultEC7(.PileResistanceCases)

            .Cases(ServCase).RcombPiles = 1
            .Cases(ServCase).RcombHelical = 1

            .Cases(ServCase).F_Slope = 1       'SF_global Slope
            .Cases(ServCase).F_Bearing = 1
            .Cases(ServCase).F_BearingMSE = 1
            .Cases(ServCase).F_Sliding = 1

            'Slope Stability Low Stands
            .Cases(ServCase).UseOnlyInSlope = True
            .Cases(ServCase).UseInSlope = False

            'Soil Nail Pullout Factor of Safety
            .Cases(DA1_1).UseFS_STR_Nails = True
            .Cases(DA1_1).FS_STR_NAILS = 1
            .Cases(DA1_1).UseCustomFS_DriveActive = True
            .Cases(DA1_1).FS_DriveActive = 1.0
            .Cases(DA1_1).UseCustomFS_DriveAtRest = True
            .Cases(DA1_1).FS_DriveAtRest = 1.0
            .Cases(DA1_1).LinkCaseToSpecificSlopeCase = True
            .Cases(DA1_1).SlopeLinkCase = 1
            .Cases(DA1_1).HasFSslopeRequirements = False
            .Cases(DA1_1).FS_SlopeMinRequired_0General = 1.0
            .Cases(DA1_1).FS_SlopeMinRequired_1Excavate = 1.05
            .Cases(DA1_1).FS_SlopeMinRequired_2Temporary = 1.1
            .Cases(DA1_1).FS_SlopeMinRequired_3Permanent = 1.3
            .Cases(DA1_1).FS_SlopeMinRequired_5ExtremeWater = 1.05
            .Cases(DA1_1).FS_SlopeMinRequired_4ExtremeEQK = 1.1

            .Cases(DA1_1).DivideRatEnd = True
            'Facing
            .Cases(DA1_1).FS_STR_SoilNailFacing = 1.0
            .Cases(DA1_1).UseFS_STR_SoinNailFacing = False
            .Cases(DA1_1).FS_STR_SoilNailFacingPermanent = 3.0

            Call Set_MSE_DefaultParameters(.Cases(DA1_1), True)
            .Cases(DA1_1).HasAccidentalEC7 = False

            .Cases(DA1_1).FS_AccidentalTertiary = New ValueRange With {.ValMax = 1.2, .ValMin = 1.0}

            '----------------------------------
            'Main Strength Case EC 7 DA1-2 
            Dim DA1_2 As Integer = 0
            .Cases(DA1_2).Name = "DA1-2"
            .Cases(DA1_2).F_C = 1.25     'Phi Soil
            .Cases(DA1_2).F_Fr = 1.25     'Phi Soil
            .Cases(DA1_2).F_Su = 1.4     'Soil Undrained Shear
            .Cases(DA1_2).F_EQ = 1       'Additional Load During EQ
            .Cases(DA1_2).F_LP = 1       'Permanent Load Plus (UnFavourable Effect)
            .Cases(DA1_2).F_LV = 1.3       'Variable Load Plus (All Effect)
            .Cases(DA1_2).F_ANCH_P = 1.1       'Anchor Derived Yield
            .Cases(DA1_2).F_ANCH_T = 1       'Anchor Derived Tieback
            .Cases(DA1_2).F_Wall = 1       'Wall Factor Used For Limite Equilibrium Pressures
            .Cases(DA1_2).F_gDSTAB = 1       'Slope Stability Load Reduction Factor
            .Cases(DA1_2).F_gSTAB = 1.25       'Slope Stability Strength Reduction Factor
            .Cases(DA1_2).F_RES = 1       'Factor on Undrained Shear
            .Cases(DA1_2).F_WaterDR = 1.3       'Factor of Static Water Pressure On Driving Effects
            .Cases(DA1_2).F_WaterRES = 1       'Factor of Static Water Pressure On Resistance Effects
            .Cases(DA1_2).F_HYDgDST = 1.3       'Factor of Hydrodynamic Effects (Only with EQ cases) On Driving Effects
            .Cases(DA1_2).F_HYDgSTAB = 1.65       'Factor on Stabilizing Effects
            .Cases(DA1_2).F_DriveEarth = 1       'Factor to increase Earth Pressures

            .Cases(DA1_2).UseGlobalMultiplierInParatie = True
            .Cases(DA1_2).F_LPfavor = 1       'Permanent Load Plus (Favorable Effect)
            .Cases(DA1_2).F_LVfavor = 1.2       'Variable Load Plus (All Effect)
            .Cases(DA1_2).UseWallFS = False
            .Cases(DA1_2).AllowFSgeoUSER = True
            .Cases(DA1_2).IsService = True

            .Cases(DA1_2).F_Qskin = 1.4
            .Cases(DA1_2).F_FrNailM = 1.25      'Used for Soil Nails Test Load
            .Cases(DA1_2).F_CnailM = 1.25      'Used for Soil Nails Test Load
            .Cases(DA1_2).F_SuNailM = 0.9      'Used for Soil Nails Test Load
            .Cases(DA1_2).F_PL = 1      'Used for Soil Nails Test Load
            .Cases(DA1_2).F_EksB = 1      'Used for Soil Nails Test Load
            .Cases(DA1_2).F_QskinNails = .Cases(DA1_2).F_Qskin

            .Cases(DA1_2).RcombPiles = 2
            .Cases(DA1_2).RcombHelical = 2

            .Cases(DA1_2).F_Slope = 1.25       'SF_global dto.
            .Cases(DA1_2).F_Bearing = 1       'dto.
            .Cases(DA1_2).F_BearingMSE = 1       'MSE_Exter Bearing Break Factor
            .Cases(DA1_2).F_Sliding = 1.1
            .Cases(DA1_2).UseOnlyInSlope = True

            .Cases(DA1_2).UseInSlope = False

            'Soil Nail Pullout Factor of Safety
            .Cases(DA1_2).UseFS_STR_Nails = True
            .Cases(DA1_2).FS_STR_NAILS = 1
            .Cases(DA1_2).UseCustomFS_DriveActive = True
            .Cases(DA1_2).FS_DriveActive = 1.0
            .Cases(DA1_2).UseCustomFS_DriveAtRest = True
            .Cases(DA1_2).FS_DriveAtRest = 1.0
            .Cases(DA1_2).LinkCaseToSpecificSlopeCase = True
            .Cases(DA1_2).SlopeLinkCase = 1
            .Cases(DA1_2).HasFSslopeRequirements = False
            .Cases(DA1_2).FS_SlopeMinRequired_0General = 1.0
            .Cases(DA1_2).FS_SlopeMinRequired_1Excavate = 1.05
            .Cases(DA1_2).FS_SlopeMinRequired_2Temporary = 1.1
            .Cases(DA1_2).FS_SlopeMinRequired_3Permanent = 1.3
            .Cases(DA1_2).FS_SlopeMinRequired_5ExtremeWater = 1.05
            .Cases(DA1_2).FS_SlopeMinRequired_4ExtremeEQK = 1.1

            .Cases(DA1_2).DivideRatEnd = True
            'Facing
            .Cases(DA1_2).FS_STR_SoilNailFacing = 1.0
            .Cases(DA1_2).UseFS_STR_SoinNailFacing = False
            .Cases(DA1_2).FS_STR_SoilNailFacingPermanent = 3.0

            Call Set_MSE_DefaultParameters(.Cases(DA1_2), True)
            .Cases(DA1_2).HasAccidentalEC7 = False

            .Cases(DA1_2).FS_AccidentalTertiary = New ValueRange With {.ValMax = 1.4, .ValMin = 1.0}

            '----------------------------------
            'Main Strength Case EC 7 DA2
            Dim DA2 As Integer = 3
            .Cases(DA2).Name = "DA2"
            .Cases(DA2).F_C = 1.25     'Phi Soil
            .Cases(DA2).F_Fr = 1.25     'Phi Soil
            .Cases(DA2).F_Su = 1.4     'Soil Undrained Shear
            .Cases(DA2).F_EQ = 1       'Additional Load During EQ
            .Cases(DA2).F_LP = 1       'Permanent Load Plus (UnFavourable Effect)
            .Cases(DA2).F_LV = 1.3       'Variable Load Plus (All Effect)
            .Cases(DA2).F_ANCH_P = 1.1       'Anchor Derived Yield
            .Cases(DA2).F_ANCH_T = 1       'Anchor Derived Tieback
            .Cases(DA2).F_Wall = 1       'Wall Factor Used For Limite Equilibrium Pressures
            .Cases(DA2).F_gDSTAB = 1       'Slope Stability Load Reduction Factor
            .Cases(DA2).F_gSTAB = 1.25       'Slope Stability Strength Reduction Factor
            .Cases(DA2).F_RES = 1       'Factor on Undrained Shear
            .Cases(DA2).F_WaterDR = 1.3       'Factor of Static Water Pressure On Driving Effects
            .Cases(DA2).F_WaterRES = 1       'Factor of Static Water Pressure On Resistance Effects
            .Cases(DA2).F_HYDgDST = 1.3       'Factor of Hydrodynamic Effects (Only with EQ cases) On Driving Effects
            .Cases(DA2).F_HYDgSTAB = 1.65       'Factor on Stabilizing Effects
            .Cases(DA2).F_DriveEarth = 1       'Factor to increase Earth Pressures

            .Cases(DA2).UseGlobalMultiplierInParatie = True
            .Cases(DA2).F_LPfavor = 1       'Permanent Load Plus (Favorable Effect)
            .Cases(DA2).F_LVfavor = 1.2       'Variable Load Plus (All Effect)
            .Cases(DA2).UseWallFS = False
            .Cases(DA2).AllowFSgeoUSER = True
            .Cases(DA2).IsService = True

            .Cases(DA2).F_Qskin = 1.4
            .Cases(DA2).F_FrNailM = 1.25      'Used for Soil Nails Test Load
            .Cases(DA2).F_CnailM = 1.25      'Used for Soil Nails Test Load
            .Cases(DA2).F_SuNailM = 0.9      'Used for Soil Nails Test Load
            .Cases(DA2).F_PL = 1      'Used for Soil Nails Test Load
            .Cases(DA2).F_EksB = 1      'Used for Soil Nails Test Load
            .Cases(DA2).F_QskinNails = .Cases(DA2).F_Qskin

            .Cases(DA2).RcombPiles = 2
            .Cases(DA2).RcombHelical = 2

            .Cases(DA2).F_Slope = 1.25       'SF_global dto.
            .Cases(DA2).F_Bearing = 1       'dto.
            .Cases(DA2).F_BearingMSE = 1       'MSE_Exter Bearing Break Factor
            .Cases(DA2).F_Sliding = 1.1
            .Cases(DA2).UseOnlyInSlope = True

            .Cases(DA2).UseInSlope = False

            'Soil Nail Pullout Factor of Safety
            .Cases(DA2).UseFS_STR_Nails = True
            .Cases(DA2).FS_STR_NAILS = 1
            .Cases(DA2).UseCustomFS_DriveActive = True
            .Cases(DA2).FS_DriveActive = 1.0
            .Cases(DA2).UseCustomFS_DriveAtRest = True
            .Cases(DA2).FS_DriveAtRest = 1.0
            .Cases(DA2).LinkCaseToSpecificSlopeCase = True
            .Cases(DA2).SlopeLinkCase = 1
            .Cases(DA2).HasFSslopeRequirements = False
            .Cases(DA2).FS_SlopeMinRequired_0General = 1.0
            .Cases(DA2).FS_SlopeMinRequired_1Excavate = 1.05
            .Cases(DA2).FS_SlopeMinRequired_2Temporary = 1.1
            .Cases(DA2).FS_SlopeMinRequired_3Permanent = 1.3
            .Cases(DA2).FS_SlopeMinRequired_5ExtremeWater = 1.05
            .Cases(DA2).FS_SlopeMinRequired_4ExtremeEQK = 1.1

            .Cases(DA2).DivideRatEnd = True
            'Facing
            .Cases(DA2).FS_STR_SoilNailFacing = 1.0
            .Cases(DA2).UseFS_STR_SoinNailFacing = False
            .Cases(DA2).FS_STR_SoilNailFacingPermanent = 3.0

            .Cases(DA2).HasAccidentalEC7 = False

            .Cases(DA2).FS_AccidentalTertiary = New ValueRange With {.ValMax = 1.4, .ValMin = 1.0}

            Call Set_MSE_DefaultParameters(.Cases(DA2), True)


        End With
    End Sub
    '------------------------------------------------------------------------------
    '       SET CODE CONTROL PARAMETERS
    '------------------------------------------------------------------------------

    Public Const FactorEl As Integer = 18
    Public Const FactorEv As Integer = 20

    Public Const AsdModeCode42 As Integer = 42
    Public Const LoadSlot43 As Integer = 43

    Public Const AremaModeCode67 As Integer = 67
    Public Const FactorWl As Integer = 71


    Public Sub Set_AREMA_2020_Combs(ByRef SActive As SoilCodeSet, Optional ByVal ActualInputName As String = "")
        With SActive
            Call .ResetCases(20)

            .HasGeneralCodeMode = False
            .GeneralCodeMode = GeneralCode.Unkonwn

            .Name = "AREMA_2020"
            If ActualInputName <> "" Then .Name = ActualInputName


            Call .RedimPileResistanceCases(3, 3)
            Dim PRFAC As New PileResistanceFactors(1)
            PRFAC.SetDefaultServiceUSA(.PileResistanceCases)


            Call SetUpAASHTO_PileResistanceFactors_9TH(.Reinforcements)
            .IsActive6 = False


            Dim AsdIndex As Integer = 1
            AsdIndex = 1
            Call SetAREMAcombonSet(.Cases(AsdIndex), FactorEl)

            AsdIndex = 0
            Call SetAREMAcombonSet(.Cases(AsdIndex), ExcavateCaseCode)

            AsdIndex = 3
            Call SetAREMAcombonSet(.Cases(AsdIndex), AsdModeCode42)

            AsdIndex = 2
            Call SetAREMAcombonSet(.Cases(AsdIndex), FactorEl)

            AsdIndex = 15
            Call SetAREMAcombonSet(.Cases(AsdIndex), CodeFifty)


            AsdIndex = 16
            Call SetAREMAcombonSet(.Cases(AsdIndex), CodeFiftyTwo)


            AsdIndex = 17
            Call SetAREMAcombonSet(.Cases(AsdIndex), AremaModeCode67)

            AsdIndex = 18
            Call SetAREMAcombonSet(.Cases(AsdIndex), FactorWl)

            AsdIndex = 19
            Call SetAREMAcombonSet(.Cases(AsdIndex), FactorDdrag)


            AsdIndex = 20
            Call SetAREMAcombonSet(.Cases(AsdIndex), AashtoCaseCode)

        End With
    End Sub

    Public Sub Set_AREMA_2020_Combs_ASD(ByRef SActive As SoilCodeSet, Optional ByVal ActualInputName As String = "")
        With SActive
            Call .ResetCases(19)

            .HasGeneralCodeMode = False
            .GeneralCodeMode = GeneralCode.Fos_ASD

            .Name = "AREMA_2020"
            If ActualInputName <> "" Then .Name = ActualInputName


            Call .RedimPileResistanceCases(3, 3)
            Dim PRFAC As New PileResistanceFactors(1)
            PRFAC.SetDefaultServiceUSA(.PileResistanceCases)


            Call SetUpAASHTO_PileResistanceFactors_9TH(.Reinforcements)
            .IsActive6 = False


            Dim AsdIndex As Integer = -1
            For ii As Integer = PublicDefaultValues.LoadCase_1_And_40Per_IMP_Or_Braking To PublicDefaultValues.LoadCase_15
                AsdIndex = AsdIndex + 1
                Call SetAREMAcombonSet(.Cases(AsdIndex), ii)
            Next

        End With
    End Sub




End Module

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
    ''' Adds the factors of one case of the code set to a wall's calculation report, as the code's factor
    ''' table gives them (GenerateSoilCodeCaseTableVertical); the soil reinforcement factors too when the
    ''' section has soil reinforcements (or such supports).
    ''' </summary>
    Public Sub GenerateSoilCode_toXML(ByRef Code As SoilCodeSet, ByVal CaseIndex As Integer, ByRef Report As FormulaFormatting.FractionBuilder,
                                      ByVal HasSoilReinforcements As Boolean, ByVal HasSoilReinforcementSupports As Boolean)
        If Code Is Nothing OrElse Report Is Nothing Then Exit Sub
        Dim Table(,) As String = Nothing
        GenerateSoilCodeCaseTableVertical(Table, Code.Cases(CaseIndex), True, Code.Name, False, False, False, False, False, HasSoilReinforcements Or HasSoilReinforcementSupports, False)
        For j As Integer = 0 To Table.GetUpperBound(1)
            If Table(0, j) IsNot Nothing Then Report.Add_SimpleEqual(Table(0, j), "=", Table(1, j), "")
        Next
    End Sub

End Module
