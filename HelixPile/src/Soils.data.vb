' Builds default soil code sets and their cases. Three Reset_SoilCode overloads, for an array, a
' single object and a list, rebuild a set whose one case has every factor at 0.9 and most options
' switched on. Set_SoilCodeCase writes the same kind of defaults into an existing case, but takes
' one factor for six entries and one flag from the caller. Set_MSE_DefaultParameters switches the
' soil reinforcement factors between resource-read values and the 0.9 defaults.
' Set_DefaultSoilCodes builds the built-in table from two reset sets plus one set per standard
' setter, so each array position follows the setter list.
Partial Module SoilCodeDefaults

    Public Const ExcavateSlopeCode As Integer = 51
    ''' <summary>
    ''' Used as the resource key for the static steel grid factor in Set_MSE_DefaultParameters, next
    ''' to the literal keys 234 and 247.
    ''' </summary>
    Public Const SteelGridCode As Integer = 58

#Region " DEFAULTS... "
    ''' <summary>
    ''' Creates a new Soil Code with empty cases - RESETS also soil code A NUMBER..
    ''' </summary>
    Public Sub Reset_SoilCode(ByRef a() As SoilCodeSet)
        ' ReDim without Preserve drops the old contents and gives indices 0 and 1; only element 1
        ' is filled here, so element 0 is Nothing afterwards.
        ReDim a(1) : a(1) = New SoilCodeSet
        ' Cases(1) is written on the following lines, so ResetCases(1) must leave index 1 in place
        ' before any case field is set.
        a(1).ResetCases(1) : a(1).Name = ""
        '********************************************************** Layer 1
        a(1).Cases(1).Name = "" : a(1).Cases(1).F_C = 0.9
        a(1).Cases(1).F_Fr = 0.9 : a(1).Cases(1).F_Su = 0.9 : a(1).Cases(1).F_EQ = 0.9
        a(1).Cases(1).F_LP = 0.9 : a(1).Cases(1).F_LV = 0.9 : a(1).Cases(1).F_ANCH_P = 0.9
        a(1).Cases(1).F_ANCH_T = 0.9 : a(1).Cases(1).F_gDSTAB = 0.9 : a(1).Cases(1).F_gSTAB = 0.9
        a(1).Cases(1).F_RES = 0.9 : a(1).Cases(1).F_WaterDR = 0.9 : a(1).Cases(1).F_WaterRES = 0.9
        a(1).Cases(1).F_HYDgDST = 0.9 : a(1).Cases(1).F_HYDgSTAB = 0.9 : a(1).Cases(1).F_DriveEarth = 0.9
        ' Unlike most entries, this flag is set to True rather than to a factor; Set_SoilCodeCase
        ' instead takes its value from the caller's c argument.
        a(1).Cases(1).UseGlobalMultiplierInParatie = True : a(1).Cases(1).F_LPfavor = 0.9 : a(1).Cases(1).F_LVfavor = 0.9
        ' AllowFSgeoUSER is the one option here set to False, in every overload of this reset and
        ' in Set_SoilCodeCase.
        a(1).Cases(1).F_Wall = 0.9 : a(1).Cases(1).UseWallFS = True : a(1).Cases(1).AllowFSgeoUSER = False
        a(1).Cases(1).IsService = True : a(1).Cases(1).F_Qskin = 0.9 : a(1).Cases(1).F_QskinNails = 0.9
        a(1).Cases(1).F_Slope = 0.9 : a(1).Cases(1).F_Bearing = 0.9 : a(1).Cases(1).F_BearingMSE = 0.9
        a(1).Cases(1).F_Sliding = 0.9 : a(1).Cases(1).F_CnailM = 0.9 : a(1).Cases(1).F_FrNailM = 0.9
        a(1).Cases(1).F_SuNailM = 0.9 : a(1).Cases(1).F_PL = 0.9 : a(1).Cases(1).F_EksB = 0.9
        a(1).Cases(1).F_QskinNailsTests = 0.9
        a(1).Cases(1).UseFS_STR_Nails = True : a(1).Cases(1).FS_STR_NAILS = 0.9
        a(1).Cases(1).UseCustomFS_DriveActive = True : a(1).Cases(1).FS_DriveActive = 0.9
        a(1).Cases(1).UseCustomFS_DriveAtRest = True : a(1).Cases(1).FS_DriveAtRest = 0.9
        a(1).Cases(1).HasFSslopeRequirements = True
        a(1).Cases(1).UseSoilReinf_FS = True : a(1).Cases(1).FS_SteelStrip_Static = 0.9
        a(1).Cases(1).FS_SteelStrip_Eq = 0.9 : a(1).Cases(1).FS_SteelGrid_Static = 0.9
        a(1).Cases(1).FS_SteelGrid_Eq = 0.9 : a(1).Cases(1).FS_Geosynthetics_Static = 0.9
        a(1).Cases(1).FS_Geosynthetics_Eq = 0.9 : a(1).Cases(1).UseSoilReinf_FS_GEO = True
        a(1).Cases(1).FS_SoilReinforcementGeo = 0.9 : a(1).Cases(1).FS_SoilReinforcementGeo_EQ = 0.9
        ' This array overload sets F_BearingMSE and the nail strength pair
        ' UseFS_STR_Nails/FS_STR_NAILS, which the single-object overload does not. It does not set
        ' the tieback shear or AS 1170 fields that the single-object overload sets.
        a(1).RedimPileResistanceCases(3, 2)
        a(1).Cases(1).DivideRatEnd = True
        a(1).Cases(1).FS_STR_SoilNailFacing = 0.9 : a(1).Cases(1).FS_STR_SoilNailFacingPermanent = 0.9
        a(1).Cases(1).UseFS_STR_SoinNailFacing = True
        a(1).Cases(1).UseCustomGravityWallFactors = True
        a(1).Cases(1).F_gWall_Bearing = 0.9 : a(1).Cases(1).F_gWall_Sliding = 0.9
        a(1).Cases(1).F_gBackFill_Bearing = 0.9 : a(1).Cases(1).F_gBackFill_Sliding = 0.9
        ' A new empty list replaces any factors held before, so no additional loads carry over
        ' from an earlier set.
        a(1).Factors = New List(Of AdditionalLoad)
    End Sub
    ''' <summary>
    ''' Creates a new Soil Code with empty cases
    ''' </summary>
    Public Sub Reset_SoilCode(ByRef a As SoilCodeSet)
        ' Because a is ByRef, a Nothing argument is replaced by a new set that the caller then
        ' sees. Set_DefaultSoilCodes relies on this when it passes a variable that starts as
        ' Nothing. A non-Nothing set is reset in place.
        If a Is Nothing Then a = New SoilCodeSet
        a.ResetCases(1) : a.Name = ""
        '********************************************************** Layer 1
        a.Cases(1).Name = "" : a.Cases(1).F_C = 0.9
        a.Cases(1).F_Fr = 0.9 : a.Cases(1).F_Su = 0.9 : a.Cases(1).F_EQ = 0.9
        a.Cases(1).F_LP = 0.9 : a.Cases(1).F_LV = 0.9 : a.Cases(1).F_ANCH_P = 0.9
        a.Cases(1).F_ANCH_T = 0.9 : a.Cases(1).F_gDSTAB = 0.9 : a.Cases(1).F_gSTAB = 0.9
        a.Cases(1).F_RES = 0.9 : a.Cases(1).F_WaterDR = 0.9 : a.Cases(1).F_WaterRES = 0.9
        a.Cases(1).F_HYDgDST = 0.9 : a.Cases(1).F_HYDgSTAB = 0.9 : a.Cases(1).F_DriveEarth = 0.9
        ' The rest of this overload writes the same 0.9 defaults as the array overload, in a
        ' different order.
        a.Cases(1).UseGlobalMultiplierInParatie = True : a.Cases(1).F_LPfavor = 0.9 : a.Cases(1).F_LVfavor = 0.9
        a.Cases(1).F_Wall = 0.9 : a.Cases(1).UseWallFS = True : a.Cases(1).AllowFSgeoUSER = False
        a.Cases(1).IsService = True : a.Cases(1).F_CnailM = 0.9 : a.Cases(1).F_FrNailM = 0.9
        a.Cases(1).F_SuNailM = 0.9 : a.Cases(1).F_PL = 0.9 : a.Cases(1).F_EksB = 0.9
        a.Cases(1).F_Qskin = 0.9 : a.Cases(1).F_QskinNails = 0.9 : a.Cases(1).F_Slope = 0.9
        a.Cases(1).F_Bearing = 0.9 : a.Cases(1).F_Sliding = 0.9 : a.Cases(1).F_QskinNailsTests = 0.9
        a.Cases(1).UseCustomFS_DriveActive = True : a.Cases(1).FS_DriveActive = 0.9
        a.Cases(1).UseCustomFS_DriveAtRest = True : a.Cases(1).FS_DriveAtRest = 0.9
        a.Cases(1).HasFSslopeRequirements = True
        a.Cases(1).DivideRatEnd = True
        a.Cases(1).FS_STR_SoilNailFacing = 0.9 : a.Cases(1).FS_STR_SoilNailFacingPermanent = 0.9
        a.Cases(1).UseFS_STR_SoinNailFacing = True : a.Cases(1).UseSoilReinf_FS = True
        a.Cases(1).FS_SteelStrip_Static = 0.9 : a.Cases(1).FS_SteelStrip_Eq = 0.9
        a.Cases(1).FS_SteelGrid_Static = 0.9 : a.Cases(1).FS_SteelGrid_Eq = 0.9
        a.Cases(1).FS_Geosynthetics_Static = 0.9 : a.Cases(1).FS_Geosynthetics_Eq = 0.9
        a.Cases(1).UseSoilReinf_FS_GEO = True : a.Cases(1).FS_SoilReinforcementGeo = 0.9
        a.Cases(1).FS_SoilReinforcementGeo_EQ = 0.9 : a.RedimPileResistanceCases(3, 2)
        a.Cases(1).UseCustomGravityWallFactors = True
        a.Cases(1).F_gWall_Bearing = 0.9 : a.Cases(1).F_gWall_Sliding = 0.9
        a.Cases(1).F_gBackFill_Bearing = 0.9 : a.Cases(1).F_gBackFill_Sliding = 0.9
        ' Only this overload and Set_SoilCodeCase set the tieback shear pair; the array and list
        ' overloads leave those fields as they were.
        a.Cases(1).UseSlopeFactorForTiebackShear = True : a.Cases(1).SlopeFactorForTiebackShear = 0.9
        a.Factors = New List(Of AdditionalLoad)
        ' The AS 1170 factors are filled by the case's own routine with argument -1, then
        ' HasAS1170Factors marks them as present. The list overload repeats this pair of steps;
        ' the array overload does neither.
        a.Cases(1).Set_AS_1170_DistributedAndConcentratedFactors(-1)
        a.Cases(1).HasAS1170Factors = True
    End Sub
    ''' <summary>
    ''' RESET A NUMBER OF SOIL CODES TO DEFAULT
    ''' </summary>
    Public Sub Reset_SoilCode(ByRef a As List(Of SoilCodeSet))
        ' Clear removes every earlier set, and then exactly one new set is added. The list must
        ' already exist, because Clear is called on it directly.
        a.Clear() : a.Add(New SoilCodeSet)
        a(1).ResetCases(1) : a(1).Name = ""
        '********************************************************** Layer 1
        a(1).Cases(1).Name = "" : a(1).Cases(1).F_C = 0.9
        a(1).Cases(1).F_Fr = 0.9 : a(1).Cases(1).F_Su = 0.9 : a(1).Cases(1).F_EQ = 0.9
        a(1).Cases(1).F_LP = 0.9 : a(1).Cases(1).F_LV = 0.9 : a(1).Cases(1).F_ANCH_P = 0.9
        a(1).Cases(1).F_ANCH_T = 0.9 : a(1).Cases(1).F_gDSTAB = 0.9 : a(1).Cases(1).F_gSTAB = 0.9
        a(1).Cases(1).F_RES = 0.9 : a(1).Cases(1).F_WaterDR = 0.9 : a(1).Cases(1).F_WaterRES = 0.9
        a(1).Cases(1).F_HYDgDST = 0.9 : a(1).Cases(1).F_HYDgSTAB = 0.9 : a(1).Cases(1).F_DriveEarth = 0.9
        a(1).Cases(1).UseGlobalMultiplierInParatie = True : a(1).Cases(1).F_LPfavor = 0.9 : a(1).Cases(1).F_LVfavor = 0.9
        a(1).Cases(1).F_Wall = 0.9 : a(1).Cases(1).UseWallFS = True : a(1).Cases(1).AllowFSgeoUSER = False
        a(1).Cases(1).IsService = True : a(1).Cases(1).F_Qskin = 0.9 : a(1).Cases(1).F_QskinNails = 0.9
        a(1).Cases(1).F_Slope = 0.9 : a(1).Cases(1).F_Bearing = 0.9 : a(1).Cases(1).F_BearingMSE = 0.9
        a(1).Cases(1).F_Sliding = 0.9 : a(1).Cases(1).F_CnailM = 0.9 : a(1).Cases(1).F_FrNailM = 0.9
        a(1).Cases(1).F_SuNailM = 0.9 : a(1).Cases(1).F_PL = 0.9 : a(1).Cases(1).F_EksB = 0.9
        a(1).Cases(1).F_QskinNailsTests = 0.9
        a(1).Cases(1).UseFS_STR_Nails = True : a(1).Cases(1).FS_STR_NAILS = 0.9
        a(1).Cases(1).UseCustomFS_DriveActive = True : a(1).Cases(1).FS_DriveActive = 0.9
        a(1).Cases(1).UseCustomFS_DriveAtRest = True : a(1).Cases(1).FS_DriveAtRest = 0.9
        a(1).Cases(1).HasFSslopeRequirements = True
        a(1).Cases(1).UseSoilReinf_FS = True : a(1).Cases(1).FS_SteelStrip_Static = 0.9
        a(1).Cases(1).FS_SteelStrip_Eq = 0.9 : a(1).Cases(1).FS_SteelGrid_Static = 0.9
        a(1).Cases(1).FS_SteelGrid_Eq = 0.9 : a(1).Cases(1).FS_Geosynthetics_Static = 0.9
        a(1).Cases(1).FS_Geosynthetics_Eq = 0.9 : a(1).Cases(1).UseSoilReinf_FS_GEO = True
        a(1).Cases(1).FS_SoilReinforcementGeo = 0.9 : a(1).Cases(1).FS_SoilReinforcementGeo_EQ = 0.9
        a(1).RedimPileResistanceCases(3, 2)
        a(1).Cases(1).DivideRatEnd = True
        a(1).Cases(1).FS_STR_SoilNailFacing = 0.9 : a(1).Cases(1).FS_STR_SoilNailFacingPermanent = 0.9
        a(1).Cases(1).UseFS_STR_SoinNailFacing = True
        a(1).Cases(1).UseCustomGravityWallFactors = True
        a(1).Cases(1).F_gWall_Bearing = 0.9 : a(1).Cases(1).F_gWall_Sliding = 0.9
        a(1).Cases(1).F_gBackFill_Bearing = 0.9 : a(1).Cases(1).F_gBackFill_Sliding = 0.9
        a(1).Factors = New List(Of AdditionalLoad)
        ' Same AS 1170 step as in the single-object overload; the tieback shear pair is not set in
        ' this overload.
        a(1).Cases(1).Set_AS_1170_DistributedAndConcentratedFactors(-1)
        a(1).Cases(1).HasAS1170Factors = True
    End Sub
    ''' <summary>
    ''' Load default values for soil code case
    ''' </summary>
    Public Sub Set_SoilCodeCase(ByRef a As SoilCodeCase, ByRef b As Double, ByRef c As Boolean)
        ' Only the fields written below change; the caller's case object is edited in place.
        a.Name = ""
        ' The caller's b goes into F_LP, F_LV, F_WaterDR, F_DriveEarth, F_LPfavor and F_LVfavor.
        ' For example, b = 1.35 makes those six 1.35 while every other factor stays 0.9.
        a.F_C = 0.9 : a.F_Fr = 0.9 : a.F_Su = 0.9 : a.F_EQ = 0.9 : a.F_LP = b : a.F_LV = b
        a.F_ANCH_P = 0.9 : a.F_ANCH_T = 0.9 : a.F_gDSTAB = 0.9 : a.F_gSTAB = 0.9 : a.F_RES = 0.9
        a.F_WaterDR = b : a.F_WaterRES = 0.9 : a.F_HYDgDST = 0.9 : a.F_HYDgSTAB = 0.9 : a.F_DriveEarth = b
        ' The flag c is the only boolean taken from the caller; all other flags below are fixed.
        a.UseGlobalMultiplierInParatie = c : a.F_LPfavor = b : a.F_LVfavor = b
        a.F_Wall = 0.9 : a.UseWallFS = True : a.AllowFSgeoUSER = False : a.IsService = True
        a.F_Qskin = 0.9 : a.F_QskinNails = 0.9 : a.F_Slope = 0.9 : a.F_Bearing = 0.9 : a.F_Sliding = 0.9
        a.F_QskinNailsTests = 0.9 : a.F_CnailM = 0.9 : a.F_FrNailM = 0.9 : a.F_SuNailM = 0.9
        a.F_PL = 0.9 : a.F_EksB = 0.9
        ' UseOnlyInSlope is set here but by none of the Reset_SoilCode overloads.
        a.UseFS_STR_Nails = True : a.FS_STR_NAILS = 0.9 : a.UseOnlyInSlope = True
        a.UseCustomFS_DriveActive = True : a.FS_DriveActive = 0.9
        a.UseCustomFS_DriveAtRest = True : a.FS_DriveAtRest = 0.9
        a.HasFSslopeRequirements = True : a.DivideRatEnd = True : a.FS_STR_SoilNailFacing = 0.9
        a.FS_STR_SoilNailFacingPermanent = 0.9 : a.UseFS_STR_SoinNailFacing = True
        a.F_BearingMSE = 0.9 : a.UseSoilReinf_FS = True : a.FS_SteelStrip_Static = 0.9
        a.FS_SteelStrip_Eq = 0.9 : a.FS_SteelGrid_Static = 0.9 : a.FS_SteelGrid_Eq = 0.9
        a.FS_Geosynthetics_Static = 0.9 : a.FS_Geosynthetics_Eq = 0.9 : a.UseSoilReinf_FS_GEO = True
        a.FS_SoilReinforcementGeo = 0.9 : a.FS_SoilReinforcementGeo_EQ = 0.9
        a.UseCustomGravityWallFactors = True
        a.F_gWall_Bearing = 0.9 : a.F_gWall_Sliding = 0.9
        a.F_gBackFill_Bearing = 0.9 : a.F_gBackFill_Sliding = 0.9
        a.UseSlopeFactorForTiebackShear = True : a.SlopeFactorForTiebackShear = 0.9
        a.Set_AS_1170_DistributedAndConcentratedFactors(-1)
        a.HasAS1170Factors = True
    End Sub
    ''' <summary>
    ''' Load default group factors for MSE based on actualy design code
    ''' </summary>
    Public Sub Set_MSE_DefaultParameters(ByRef a As SoilCodeCase, Optional ByVal b As Boolean = False)
        ' The argument is stored first, and the branch below then reads the stored flag. With the
        ' default False, the call writes back the same 0.9 set that Reset_SoilCode uses.
        a.UseSoilReinf_FS = b
        If a.UseSoilReinf_FS = True Then
            ' The three static factors come from BinaryResources by key, and the earthquake ones
            ' are literals. The key for steel grid is the module constant SteelGridCode.
            a.FS_SteelStrip_Static = BinaryResources.GetDouble(234) : a.FS_SteelStrip_Eq = 0.9 : a.FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
            a.FS_SteelGrid_Eq = 1.161 : a.FS_Geosynthetics_Static = BinaryResources.GetDouble(247) : a.FS_Geosynthetics_Eq = 1.503
            ' UseSoilReinf_FS_GEO is set opposite to UseSoilReinf_FS: it is False in this branch
            ' and True in the else branch.
            a.UseSoilReinf_FS_GEO = False : a.FS_SoilReinforcementGeo = 1.503 : a.FS_SoilReinforcementGeo_EQ = 0.9
        Else
            ' These values match what the Reset_SoilCode overloads write for the same fields.
            a.FS_SteelStrip_Static = 0.9 : a.FS_SteelStrip_Eq = 0.9 : a.FS_SteelGrid_Static = 0.9
            a.FS_SteelGrid_Eq = 0.9 : a.FS_Geosynthetics_Static = 0.9 : a.FS_Geosynthetics_Eq = 0.9
            a.UseSoilReinf_FS_GEO = True : a.FS_SoilReinforcementGeo = 0.9 : a.FS_SoilReinforcementGeo_EQ = 0.9
        End If
    End Sub

    ''' <summary>
    ''' Fills the array of built-in soil code sets (SoilCodeDefaults.Columns): at 0 and 1 the basic set that
    ''' Reset_SoilCode makes (stages with no code read set 0), then one set per standard that the
    ''' Set_ routines of this module write, in the order their files stand.
    ''' </summary>
    Public Sub Set_DefaultSoilCodes(ByRef a() As SoilCodeSet)
        ' A list collects the sets so their number need not be known before the array is made.
        Dim L As New List(Of SoilCodeSet)
        ' Indices 0 and 1 each get a separate basic set, so editing one does not change the other.
        For i As Integer = 0 To 1
            Dim basic As SoilCodeSet = Nothing
            ' basic starts as Nothing, so the single-object overload creates the instance before
            ' filling it.
            Reset_SoilCode(basic)
            L.Add(basic)
        Next
        ' A set's array index is 2 plus its place in this list: Set_AASHTO_LRFD6 lands at 2 and
        ' Set_Default_AASHTO_GFRP_17_2 at 32, giving 33 entries in all. Inserting, removing or
        ' reordering entries shifts every later index. Set_Canadian_CSA_S6_19 appears three times,
        ' with arguments 0, 1 and 2.
        Dim setters As New List(Of Action(Of SoilCodeSet)) From {
            Sub(c) Set_AASHTO_LRFD6(c), Sub(c) Set_AASHTO_LRFD8(c), Sub(c) Set_AASHTO_LRFD9_WITH_WIND_SEPARATE(c),
            Sub(c) Set_Default_PENDOT_AASHTO(c), Sub(c) Set_Default_CALTRANS_2012(c), Sub(c) Set_Default_CALTRANS_2012_MODIFIED(c),
            Sub(c) Set_CALTRANS_2019_SEPARATE_WIND(c), Sub(c) Set_CALTRANS_2019_ABUTMENTS(c),
            Sub(c) Set_Default_CHINA_Combs_Level1(c), Sub(c) Set_Default_CHINA_Combs_Level2(c), Sub(c) Set_Default_CHINA_Combs_Level3(c),
            Sub(c) Set_Default_AASHTO_GSBWT2_LRFD(c), Sub(c) Set_Default_BS6349_Combs(c),
            Sub(c) Set_Canadian_2018_WithoutCranes(c), Sub(c) Set_Canadian_2018_WitCranes(c),
            Sub(c) Set_Canadian_CSA_S6_19(c, 0), Sub(c) Set_Canadian_CSA_S6_19(c, 1), Sub(c) Set_Canadian_CSA_S6_19(c, 2),
            Sub(c) Set_BS_EC7_Standard(c), Sub(c) Set_BS_EC7_Accidental(c),
            Sub(c) Set_BS_EC7_Standard_UpdatedGroundAnchors(c), Sub(c) Set_BS_EC7_Standard_AndAccidental(c),
            Sub(c) Set_PAS8810_2016_Standard(c), Sub(c) Set_AREMA_2020_Combs(c), Sub(c) Set_AREMA_2020_Combs_ASD(c),
            Sub(c) Set_ASCE7_22_FACTOREDCOMBS(c), Sub(c) Set_ASCE7_22_SLSCOMBS(c),
            Sub(c) Set_Default_HK2020_GFM_Combs(c), Sub(c) Set_Default_HK2020_PFM_Combs(c),
            Sub(c) Set_AS_Standard(c), Sub(c) Set_Default_AASHTO_GFRP_17_2(c)}
        For Each setter As Action(Of SoilCodeSet) In setters
            ' Each setter gets a freshly constructed SoilCodeSet, not one passed through
            ' Reset_SoilCode, so any field a setter leaves unwritten keeps the constructor's
            ' value.
            Dim codeSet As New SoilCodeSet
            setter(codeSet)
            L.Add(codeSet)
        Next
        ' The ByRef parameter is pointed at the new array; an array the caller passed in is not
        ' filled but replaced.
        a = L.ToArray()
    End Sub
#End Region


End Module
