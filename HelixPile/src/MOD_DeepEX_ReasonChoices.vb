''' <summary>
''' Defines integer codes for the choices a user or routine can make, as constants on ReasonChoices,
''' so a single Integer names both the topic and the option. Codes are grouped in numeric bands by
''' topic. Negatives are control signals and small values cover directions, wall, water and stage
''' items. The hundreds hold supports, wall types, surcharges, soil and excavation, and from 900 up
''' come analysis methods, general settings and soil descriptions. No two constants share a value,
''' so each code stands for exactly one choice.
''' </summary>
Module MOD_DeepEX_ReasonChoices

    Public Class ReasonChoices

        'Special signals
        Public Const Item_From As Integer = -1000 'Boudary value on arrays
        Public Const Item_To As Integer = -999    'Boudary value on arrays
        Public Const Item_Nothing As Integer = -1 'For no design code
        ''' <summary>
        ''' The three perform requests take consecutive values -100 to -98.
        ''' </summary>
        Public Const Item_PerformAnalysis As Integer = -100
        Public Const Item_PerformSlope As Integer = -99
        Public Const Item_PerformOptimization As Integer = -98
        Public Const Item_WallEmbedment As Integer = -50
        ''' <summary>
        ''' All stages and this stage are the two adjacent scope signals, -10 and -9.
        ''' </summary>
        Public Const Item_ApplyToAllStages As Integer = -10
        Public Const Item_ApplyToThisStage As Integer = -9

        ''' <summary>
        ''' Directions and position measures take 0 through 6; Item_Left is 0, so 0 is a real choice
        ''' and not an empty one.
        ''' </summary>
        Public Const Item_Left As Integer = 0
        Public Const Item_Right As Integer = 1
        Public Const Item_Center As Integer = 2
        Public Const Item_Up As Integer = 3
        Public Const Item_Down As Integer = 4
        Public Const Item_Depth As Integer = 5
        Public Const Item_Elevation As Integer = 6

        'Wall
        Public Const Item_LeftWall As Integer = 7
        ''' <summary>
        ''' Wall items continue the low band at 7 to 9.
        ''' </summary>
        Public Const Item_2ndWall As Integer = 8
        Public Const Item_Wall As Integer = 9

        'Groundwater
        Public Const Item_Water As Integer = 10
        ''' <summary>
        ''' Water method codes 11 to 13 follow the general Item_Water at 10, and Item_Stage at 20
        ''' shares this low band.
        ''' </summary>
        Public Const Item_Water_Hydrostatic As Integer = 11
        Public Const Item_Water_SimpleFlow As Integer = 12
        Public Const Item_Water_Flownet As Integer = 13
        Public Const Item_Stage As Integer = 20

        'Support
        Public Const Item_Support As Integer = 99
        ''' <summary>
        ''' Support elements run 100 to 113 with a gap at 105 to 109; the general Item_Support is
        ''' 99, just below them.
        ''' </summary>
        Public Const Item_Tieback As Integer = 100
        Public Const Item_Strut As Integer = 101
        Public Const Item_Raker As Integer = 102
        Public Const Item_FloorSlab As Integer = 103
        Public Const Item_FixedSupport As Integer = 104
        Public Const Item_Heelblock As Integer = 110
        Public Const Item_Walers As Integer = 111
        Public Const Item_SupportElement As Integer = 112
        Public Const Item_Tunnel As Integer = 113

        'Wall Type
        Public Const Item_WallType_SoldierPile As Integer = 200
        ''' <summary>
        ''' Wall types pair each base type with an RC variant where one exists; the sheet pile at
        ''' 202 has none.
        ''' </summary>
        Public Const Item_WallType_SoldierPileRC As Integer = 201
        Public Const Item_WallType_SheetPile As Integer = 202
        Public Const Item_WallType_SecantPile As Integer = 203
        Public Const Item_WallType_SecantPileRC As Integer = 204
        Public Const Item_WallType_TangentPile As Integer = 205
        Public Const Item_WallType_TangentPileRC As Integer = 206



        'Surcharge
        Public Const Item_Surcharge As Integer = 300
        ''' <summary>
        ''' Surcharge kinds follow the general Item_Surcharge at 300; 400, 500 and 600 each open a
        ''' band for order, soil and excavation.
        ''' </summary>
        Public Const Item_LineLoad As Integer = 301
        Public Const Item_WallSurcharge As Integer = 302
        Public Const Item_FieldSurcharge As Integer = 303

        'Design Code
        Public Const Item_Order As Integer = 400

        'Soil
        Public Const Item_SoilTypes As Integer = 500
        Public Const Item_Soil As Integer = 501
        Public Const Item_Boring As Integer = 502
        Public Const Item_SPT As Integer = 503
        Public Const Item_CPT As Integer = 504

        'Excavation
        Public Const Item_Excavation As Integer = 600


        'Analysis Settings
        'Type of Analysis
        Public Const Item_Analysis_LEM As Integer = 900
        ''' <summary>
        ''' Analysis types take 900 to 903.
        ''' </summary>
        Public Const Item_Analysis_NonLinearSprings As Integer = 901
        Public Const Item_Analysis_Combined As Integer = 902
        Public Const Item_Analysis_FEM As Integer = 903

        'Driving Soil Force Selection
        Public Const Item_Analysis_DriveKa As Integer = 1000
        ''' <summary>
        ''' Driving choices use 1000 to 1006, 1012, 1060, 1070, 1075 and 1078 to 1083, so the group
        ''' is not contiguous. A range test of 1000 to 1006 would miss most of them.
        ''' </summary>
        Public Const Item_Analysis_DriveKo As Integer = 1001
        Public Const Item_Analysis_DrivePeck As Integer = 1002

        Public Const Item_Analysis_DriveKaTrapezoid As Integer = 1003
        Public Const Item_Analysis_DriveTwoStepRectangular As Integer = 1004
        Public Const Item_Analysis_DriveCustom As Integer = 1005
        Public Const Item_Analysis_DriveFHWA As Integer = 1006

        ''' <summary>
        ''' The wall friction option sits inside the driving numbers at 1007, although it is not a
        ''' driving method.
        ''' </summary>
        Public Const Item_Analysis_IncludeWallfriction As Integer = 1007

        'Resisting Soil Force Selection
        Public Const Item_Analysis_Resisting_Kp As Integer = 1008
        ''' <summary>
        ''' Resisting choices are 1008 to 1011 here and 1061 to 1063 further down.
        ''' </summary>
        Public Const Item_Analysis_Resisting_Ko As Integer = 1009
        Public Const Item_Analysis_Resisting_KoTimesFactor As Integer = 1010
        Public Const Item_Analysis_Resisting_KpDivided As Integer = 1011

        Public Const Item_Analysis_DriveAASHTOtemp As Integer = 1012

        ''' <summary>
        ''' 3033 lies outside every other band, so it cannot match any analysis or soil code.
        ''' </summary>
        Public Const Item_WhoIsYourDaddy As Integer = 3033 'This is a special choice

        Public Const Item_Analysis_DriveAdaptive As Integer = 1060
        Public Const Item_Analysis_Resisting_KpUser As Integer = 1061
        Public Const Item_Analysis_Resisting_KpPassiveSlope As Integer = 1062
        Public Const Item_Analysis_Resisting_WMATA As Integer = 1063

        Public Const Item_Analysis_DriveKaKo As Integer = 1070


        Public Const Item_Analysis_DriveKaMult As Integer = 1075  'Combination of Rankine, Coulomb and AASHTO. 2024.

        Public Const Item_Analysis_DriveEAB As Integer = 1078 'For EAB method
        Public Const Item_Analysis_DriveWMATA As Integer = 1079 'For WMATA method
        Public Const Item_Analysis_DriveNYDEP As Integer = 1080 'For NYDEP Method
        Public Const Item_Analysis_DriveCTA_2017 As Integer = 1081 'For City of Chicago Transportation CTA_2017 Method
        Public Const Item_Analysis_DriveSchabel1982 As Integer = 1082 'For Schabel 1982 method.
        Public Const Item_Analysis_MSE As Integer = 1083 'For MSE

        ''' <summary>
        ''' Wall analysis methods take 1100 to 1104.
        ''' </summary>
        Public Const Item_Analysis_Wall_Blum As Integer = 1100
        Public Const Item_Analysis_Wall_SimpleSpan As Integer = 1101
        Public Const Item_Analysis_Wall_SimpleSpanNegativeMoments As Integer = 1102
        Public Const Item_Analysis_Wall_CALTRANS As Integer = 1103
        Public Const Item_Analysis_Wall_WMATA As Integer = 1104

        ''' <summary>
        ''' General settings use 1504 and 1505.
        ''' </summary>
        Public Const Item_GeneralSetting_WMATA As Integer = 1504
        Public Const Item_GeneralSetting_CTA_2017 As Integer = 1505


        'Soil Types
        Public Const Item_Soil_OrganicsPeat As Integer = 1999
        ''' <summary>
        ''' Soil types run 1999 to 2005, with organics/peat placed one below sand.
        ''' </summary>
        Public Const Item_Soil_Sand As Integer = 2000
        Public Const Item_Soil_Silt As Integer = 2001
        Public Const Item_Soil_Clay As Integer = 2002
        Public Const Item_Soil_Gravel As Integer = 2003
        Public Const Item_Soil_IGM As Integer = 2004
        Public Const Item_Soil_Rock As Integer = 2005

        ''' <summary>
        ''' Density terms 2009 to 2013 run from very loose to very dense, so a larger code means
        ''' denser soil.
        ''' </summary>
        Public Const Item_Soil_VeryLoose As Integer = 2009
        Public Const Item_Soil_Loose As Integer = 2010
        Public Const Item_Soil_MediumDense As Integer = 2011
        Public Const Item_Soil_Dense As Integer = 2012
        Public Const Item_Soil_VeryDense As Integer = 2013

        ''' <summary>
        ''' Consistency terms 2020 to 2025 likewise rise from very soft to hard.
        ''' </summary>
        Public Const Item_Soil_VerySoft As Integer = 2020
        Public Const Item_Soil_Soft As Integer = 2021
        Public Const Item_Soil_MediumStiff As Integer = 2022
        Public Const Item_Soil_Stiff As Integer = 2023
        Public Const Item_Soil_VeryStiff As Integer = 2024
        Public Const Item_Soil_Hard As Integer = 2025


    End Class

End Module
