Partial Module CostReports
    Function Cost_SummaryAssumptionsString(ByRef im As CostInputs, ByRef uni As ProjectInfoHelper.ProjectInfo2) As String
        Dim str As String = "<ul>"
        str &= "<li> Productivity were entered in [ "
        str &= "</li>"
        str &= "<li> Mark-up were entered in [ % "
        str &= "</li>"

        If (im.Include_MOB) Then
            str &= "<li> Mark-Up for Mobilization : " & im.P_MOB & " % </li>"
        End If
        If (im.Include_Over) Then
            str &= "<li> Mark-Up for Overhead and Insurance : " & im.P_Over & " % </li>"
        End If
        If (im.Include_Cont) Then
            str &= "<li> Mark-Up for Contingency and Profit : " & im.P_Cont & " % </li>"
        End If
        If (im.Include_MGlobal) Then
            str &= "<li> Global Mark-Up : " & im.M_Global & " % </li>"
        End If

        If im.Use_Length Then
            str &= "<li> Supported Length " & "L<sub>sup.</sub> = " & Math.Round(im.Exc_L, 2) & uni.Panel & " </li>"
            str &= "<li> Un-Supported Length " & "L<sub>unsup.</sub> = " & Math.Round(im.Exc_Lsup, 2) & uni.Panel & " </li>"
            str &= "<li> Average Excavation Depth " & Math.Round(im.Exc_PER, 2) & uni.Panel & " </li>"
        Else
            str &= "<li> Average Excavation Depth = " & uni.Panel & "</li>"
        End If
        Return str
    End Function

    Public Structure ExcavationCost
        Dim S_L As Double
        Dim R_L As Double

        Dim B_L As Double
        Dim B_M As Double

        Dim H_E As Double
        Dim C_L As Double
        Dim C_M As Double

        Dim Use_Exc_Mult As Boolean
        Dim Exc_Mult As Double
        Dim VOL_EXP As Double '     m^3/section
        Dim Use_Mcompact As Boolean '     Flag

        Dim Use_Sizefactors As Object '     Flag
        Dim FrictionFactor As Double '     Result Factor depending on experience with contractor (Efficiency Factor)
        Dim MassFactor As Double '     Result Factor depending on operational time (Rental Factor)
        Dim ST_D As Double '     Standard deviation of the method

        Dim ContaminationType As Int32
        Dim D1 As Double
        Dim D2 As Double
        Dim CP As Double
        Dim ContaminationM As Int32
        Dim MC() As Double

        Dim F_Struts As Double
        Dim F_TopDown As Double
    End Structure

    Public Structure CostResult

        Dim Factor1 As Double

        Dim Factor2 As Double 'inst
        Dim Factor3 As Double 'mat
        Dim Factor4 As Double 'M
        Dim Factor5 As Double 'm 'Contamination
        Dim Factor6 As Double 'm^3 / cluster
        Dim Factor7 As Double 'm^3 / cap_beam
        Dim Factor8 As Double 'm^3 / beam
        Dim Factor9 As Double 'm^3 / support
        Dim Factor10 As Double 'm^3 / sleeper
        Dim Factor11 As Double 'm^3 / strand

        Dim Factor12 As Double 'Number_of_Bores
        Dim Factor13 As Double 'Number_of_Piles
        Dim Factor14 As Double 'Number_of_Jacks
        Dim Factor15 As Double 'Number_of_Supports
        Dim Factor16 As Double 'Number_of_Sleepers
        Dim Factor17 As Double 'Number_of_Strands

        Dim Factor18 As Double 'm
        Dim Factor19 As Double 'm

        Dim Factor20 As Double 'm^3
        Dim Factor21 As Double 'm^2
        Dim Factor22 As Double 'm^2
        Dim Factor23 As Double 'm^3
        Dim Factor24 As Double 'm^3
        Dim Factor25 As Double 'm^3

        'WALL------------
        Dim Factor26 As Double
        Dim Factor27 As Double 'VOL_Excavation
        Dim Factor28 As Double 'VOL_Concrete
        Dim Factor29 As Double 'VOL_Shotcrete
        Dim Factor30 As Double 'M_Rebar
        Dim Factor31 As Double 'M_Rebar_Max
        Dim Factor32 As Double 'Total_Weight_Beams
        Dim Factor33 As Double 'M_tot
        Dim Factor34 As Double
        Dim Factor35 As Double
        Dim Factor36 As Double
        Dim Factor37 As Double

        'TB--------
        Dim Factor38 As Double
        Dim Factor39 As Double ' inst proofrolling

        'Struts-----
        Dim Factor40 As Double
        Dim Factor41 As Double 'Mbulk
        Dim Factor42 As Double 'M_Pipes
        Dim Factor43 As Double

        Dim Factor44 As Double
        Dim Factor45 As Double
        Dim Factor46 As Double
        Dim Factor47 As Double

        Dim Factor48 As Double

        Dim Factor49 As Double
        Dim Factor50 As Double
        Dim Factor51 As Double

        Dim FactorList52() As Double
        Dim Factor53 As Double
        Dim Factor54 As Double
        Dim Factor55 As Double

        Dim Factor56 As Double
        Dim Factor57 As Double
        Dim FactorList58() As Double
        Dim Factor59 As Double

        Dim Factor60 As Double
        Dim Factor61 As Double
        Dim Factor62 As Double
        Dim Factor63 As Double

        Dim Factor64 As Double
        Dim Factor65 As Double
        Dim Factor66 As Double
        Dim Factor67 As Double
        Dim Factor68 As Double
        Dim Factor69 As Double
        Dim Factor70 As Double
        Dim Factor71 As Double

        Dim Factor72 As Double
        Dim Factor73 As Double
        Dim Factor74 As Double
        Dim Factor75 As Double
        Dim Factor76 As Double
        Dim Factor77 As Double
        Dim Factor78 As Double


        'WALE_MC-------
        Dim Factor79 As Double

        'WALE_HC-------
        Dim Factor80 As Double
        Dim Factor81 As Double
        Dim Factor82 As Double
        Dim Factor83 As Double

        Dim Factor84 As Double
        Dim Factor85 As Double
        Dim Factor86 As Double
        Dim Factor87 As Double

        Dim Factor88 As Double
        Dim Factor89 As Double
        Dim Factor90 As Double
        Dim Factor91 As Double

        Dim Factor92 As Double
        Dim Factor93 As Double
        Dim Factor94 As Double
        Dim Factor95 As Double

        Dim Factor96 As Double

        'COFFER----
        Dim Factor97 As Double
        Dim Factor98 As Double
        Dim Factor99 As Double
        Dim Factor100 As Double

        Dim Factor101 As Double
        Dim Factor102 As Double
        Dim Factor103 As Double
        Dim Factor104 As Double
        Dim Factor105 As Double
        Dim Factor106 As Double
        Dim Factor107 As Double

        Dim Factor108 As Double
        Dim Factor109 As Double
        Dim Factor110 As Double
        Dim Factor111 As Double
        Dim Factor112 As Double
        Dim Factor113 As Double
        Dim Factor114 As Double
        Dim Factor115 As Double

        Dim Factor116 As Double
        Dim Factor117 As Double
        Dim Factor118 As Double


        ' durations, quantities and costs the schedule and the cost tables set and read
        Dim TransvRFTsDurNeeded, InclDurNeeded, BarsDurNeeded, StraightDurNeeded, MeshDurNeeded, PanelsDurNeeded As Double
        Dim ShotcreteDurNeeded, SprayDurNeeded, TotalDurNeeded, HorizontalDrainsDuration, Duration_HorizDrains As Double
        Dim HorizontalDrainsPrepDuration, VerticalDrainsDuration, Duration_VerticalDrains, VerticalDrainsPrepDuration As Double
        Dim Duration_Perimetra, OnLandsldeBodyDuration, PerimetreDurNeeded, Duration_Extremities, ExtremitiesPrepDuration As Double
        Dim SupportInclLength, SupportStrLength, HorizontalDrainsVolume, VerticalDrainsVolume, SupportPerimLength As Double
        Dim cj, cn, cg, cl, cf, ch, ci, ck, cm, bw, by, ca, bz, cb, cd, bx, cc, ce, co, cr, cp, ct, ax, aw As Double
        Dim ao, ap, bd, bs, bn, o, g, h, i, j, w, x, y, z, aa, ab, ac, ad, ae, af, ag, ah, ai, aj, ak, b As Double
        Dim nru, Rounding, Flags, Style, Alignment, Precision, Decimals, Tolerance, Weight, Pattern, Revision As Double
        Dim Texture, Width, Spacing, Pigment, Binder, Material, Labor, HHB_Cost, BS_Concrete_Total_Volume As Double
        Dim BS_Formwork_Total_Area, BS_Shoring_Total_Cost, BS_CableDucts_Total_Cost, BS_RebarCage_Total_Weight As Double
        Dim BS_RebarCage_Total_Cost, BS_ExcComp_Total_Cost, DW_Total_Pump_Cost, DW_Gravel_Crushing_Cost As Double
        Dim DW_Plinth_Fine_Material_Cost, BS_FineMaterial_Total_Volume, Joints_Total_Quantity, StructExc_Total_Quantity As Double
        Dim ENV_Dewatering_Quantity, ENV_CrushracGravel_Quantity, ENV_SLean_Concrete_Quantity, ENV_Filter_Quantity As Double
        Dim ENV_DrainPipes_Quantity, ENV_GeonetJute_Quantity, ENV_FilterSandGravel_Quantity, ENV_WheelFrontBulldozers_Quantity As Double
        Dim ENV_Repg_Quantity, EndingSteps_Quantity, dn As Double
    End Structure

    Public Structure CostInputs
        Dim Include_MOB As Boolean '         Flag to include Mobilization
        Dim Include_Over As Boolean '         Flag to include Overhead and Insurance
        Dim Include_Cont As Boolean '         Flag to include Contingency
        Dim Include_MGlobal As Boolean '         Flag to include Global Markup
        Dim P_MOB As Double '         % Mark-up for Mobilization
        Dim P_Over As Double '         % Mark-up for Overhead and Insurance
        Dim P_Cont As Double '         % Mark-up for Contingency and Profit
        Dim M_Global As Double '         % Global Mark-up
        Dim Use_total_M As Boolean

        Dim UnitSystem As Integer

        Dim Currency_AutoConvert As Boolean
        Dim Use_Length As Boolean
        Dim Exc_L As Double
        Dim Exc_PER As Double

        Dim Exc_Lsup As Double

        Dim TimeType As Integer '         Duration Input type  - 0 : By Productivity , 1 : By Time per Stage
        Dim TimePerStage As Double '         Days per Stage of construction
        Dim TimeTotal As Double '         Total Duration (Days)

        Dim CityCST As CityCost
        Dim CountryDes As String
        Dim StateDes As String
        Dim CUR As Currency
        Dim C_WALL As WallCost

        Dim C_TB As TiebackCost
        Dim C_STR As StrutCost
        Dim C_SLB As SlabCost
        Dim C_WALE As WaleCost
        Dim C_EXC As ExcavationCost
        Dim C_WTR As DewaterCost
        Dim ExtraCostFlag As Double

    End Structure
    Public Structure Currency
        Dim DES As String
        Dim CurveIndices() As Integer
        Dim CurveValue As Double
    End Structure
    Public Structure Country2
        Dim Name As String
        Dim States() As State2
    End Structure
    Public Structure State2
        Dim Name As String
        Dim Cities() As CityCost
    End Structure
    Public Structure CityCost
        Dim Type As Int32
        Dim M_Inst As Double
        Dim M_lab As Double
        Dim M_mat As Double
        Dim M_Tot As Double
        Dim Use_Mtot As Boolean
        Dim ZIP1 As String
        Dim ZIP2 As String
        Dim City As String
    End Structure

    Public Structure TiebackCost
        Dim S_Type As Integer '      0:STD, 1:MC, 2:HC
        Dim Use_M_Obstruct As Boolean
        Dim M_Obstruct As Double
        Dim SC() As Double '      Values For MC Structural Items for [0:Pipes Length, 1:Hollow Sections, 2:Pipes Welding, 3:Connections, 4:ST_Jacks, 5:Hy_Jacks]
        Dim R_Type As Integer '   The profile type of rollers 0:Sheet piles  1:HP Piles
        Dim RC() As Double
        Dim Use_Header As Boolean
        Dim Header As Double

        Dim UseSizeFactors As Boolean
        Dim FactorF As Double '      ' Result Factor depending on experience with contractor (Efficiency Factor)
        Dim FactorM As Double '      ' Result Factor depending on operational time (Rental Factor)
        Dim ST_D As Double '      ' Standard deviation of the method

        Dim Strand_MAT As Double() '      Values For HC Structural elements for [0:Elements Material,1:Horizontal Elements Material, 2: Elements Grout Price, 3: Beams and Cables, 4: Welding, 5:Multi Strand Jacks]
        Dim grout_MAT As Double
        Dim grout_INST As Double
        Dim grout_Over As Double

    End Structure

    Public Structure WallCost
        Dim SP_Type As Int32   ' Sheet Pile Type Flag [0:MC, 1:HC]

        Dim SP_INST() As Double
        ''' <summary>
        ''' 'Sheet Pile / Pile Cap Installation Cost Without Wastes Material Price and MterialTransport
        ''' </summary>

        Dim SP_Lagging_I As Double
        Dim SP_Lagging_M As Double
        Dim SP_ST_D As Double
        Dim SCP_Type As Int32 '    Contamination Type of Shotcrete
        Dim SCP_INST() As Double
        Dim SCP_ST_D As Double

        Dim SHP_Type As Int32
        Dim SHP_INST() As Double
        Dim SHP_MAT() As Double
        Dim SHP_ST_D As Double

        Dim SW_Trench_SOIL As Double '      [Use Mean Value] Steel Concrete Walls In Soil Excavation Needed For rectangular trenches for 1 m^3 of Excavation
        Dim SW_Trench_ROCK As Double
        Dim SW_Tremie_MAT As Double '      material Needed For Tremie Concrete for 1 m^3 of Tremie Concrete
        Dim SW_Tremie_INST As Double '    Installation Of Tremie Concrete for 1 m^3 of Tremie Concrete
        Dim SW_ST_D As Double
        Dim SW_Over As Double
        Dim SW_M_R As Double

        Dim SW_RebarMatMultiplier As Double

        Dim Use_M_Obstruct As Boolean
        Dim M_Obstruct As Double

        Dim FactorF As Double
        Dim FactorM As Double
        Dim Use_SizeFactors As Boolean
        Dim DoNotAllowLessThan1 As Boolean

    End Structure

    Public Structure StrutCost
        Dim StrutRateA As Double ' m 'Contamination
        Dim StrutRateB As Double ' m^3 / cluster
        Dim INST As Double

    End Structure

    Public Structure SlabCost
        Dim R_MAT As Double
        Dim C_MAT As Double
        Dim Mties As Double
        Dim R_INST As Double
        Dim C_INST As Double
        Dim Mtop As Double
        Dim Conventional As Boolean
        Dim SW_M As Double
    End Structure
    Public Structure WaleCost
        Dim Include As Boolean
        Dim WaleRateA As Double 'diaphragm 
        Dim WaleRateB As Double 'diaphragm 
        Dim INST As Double
        Dim WaleFlag As Boolean 'soe 
        Dim WaleRateD As Double 'soe 

    End Structure
    Public Structure DewaterCost
        Dim Include As Boolean
        Dim Include_Pumps As Boolean
        Dim Include_wells As Boolean
        Dim Wells_INST As Double
        Dim Wells_MAT As Double
        Dim Wells_Nuser As Int32
        Dim Wells_SP As Double
        Dim Wells_User As Boolean
        Dim Wells_ST_D As Double
        Dim Pumps_INST As Double
        Dim Pumps_Nwell As Integer
        Dim Pumps_Nuser As Integer
        Dim Pumps_User As Boolean
    End Structure

End Module
