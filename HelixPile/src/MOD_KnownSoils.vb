''' <summary>
''' Maps integer soil codes to display text and to a 0 or 1 group, with no shared state since every
''' member is Shared. The constants give each soil a number from 0 to 53. Two Select Case lookups
''' turn a number into either a full name or a short code. GenerateKnownSoilArray walks every number
''' from 0 up to NumberOfKnownSoils and fills an array from one of those lookups, so each array
''' position equals its soil code. ReturnSoilType sorts codes into two groups with early returns.
''' For this to work, the codes must stay in one unbroken run starting at 0, and each lookup needs a
''' case for every code.
''' </summary>
Module MOD_KnownSoils
    ''' <summary>
    ''' Soil codes are plain integers. A code's value is also its index in the arrays built by
    ''' GenerateKnownSoilArray, so existing values must keep their numbers.
    ''' </summary>
    Class KnownSoil
        ''' <summary>
        ''' Code 0 is the fallback value. A soil-code field that has never been set is an Integer
        ''' that defaults to 0, so it reads as "Not defined" in both lookups, and ReturnSoilType
        ''' places it in the 0 group.
        ''' </summary>
        Public Const GeneralSoil As Integer = 0
        Public Const BostonBlueClay As Integer = 1
        Public Const MaineOrganicClay As Integer = 2
        Public Const BangkokClay As Integer = 3
        Public Const AtchafalayaClay As Integer = 4
        Public Const AGS_Clay As Integer = 5
        Public Const Connecticut_Varved_Clay As Integer = 6
        ''' <summary>
        ''' The crust variant has code 7, but its cases sit straight after code 1 in both lookups.
        ''' The array index comes from the numeric value here, not from where the case is written.
        ''' </summary>
        Public Const BostonBlueClay_Crust As Integer = 7
        Public Const LondonClay As Integer = 8
        Public Const SanFranciscoBayMud As Integer = 9
        ''' <summary>
        ''' ColmaSand is one of the five codes that ReturnSoilType returns 0 for. The other codes
        ''' near it, such as 11 and 12, fall to 1.
        ''' </summary>
        Public Const ColmaSand As Integer = 10
        Public Const PotomacGroupClay As Integer = 11
        Public Const ChicagoClay As Integer = 12
        Public Const FernandoFormation As Integer = 13
        Public Const GlacialTill As Integer = 14
        Public Const Fill As Integer = 15
        Public Const LowerBayMud As Integer = 16
        Public Const OldBayClayCrust As Integer = 17
        Public Const OldBayClay As Integer = 18
        Public Const ThanetSand As Integer = 19
        Public Const LodgementTILL As Integer = 20
        Public Const Gault_formation As Integer = 21
        Public Const White_chalk_subgroup As Integer = 22
        Public Const Crag_group As Integer = 23
        Public Const Hodder_mudstone_formation As Integer = 24
        Public Const MMG_Mudstone As Integer = 25
        Public Const MMG_Sandstone As Integer = 26
        Public Const MMG_Siltstone As Integer = 27
        Public Const MMG_Gypsum As Integer = 28
        Public Const Lambeth_group_WRB As Integer = 29
        Public Const Lambeth_group_UPR As Integer = 30
        Public Const Lambeth_group_Clay As Integer = 31
        Public Const Lambeth_group_SandGravel As Integer = 32
        Public Const Upper_limestone_formation_UK As Integer = 33
        Public Const Colluvium As Integer = 34
        Public Const BoulderClay As Integer = 35
        Public Const Oxford_clay As Integer = 36
        ''' <summary>
        ''' The codes run from 0 to 53 with no gaps or repeats. A skipped number would show up as a
        ''' single-space entry in the generated arrays, and a repeated number would make the later
        ''' case in each lookup unreachable.
        ''' </summary>
        Public Const LGS_Lower_greensand_group As Integer = 37
        Public Const Ampthill_clay As Integer = 38
        Public Const COD_Coombe_deposits As Integer = 39
        Public Const TPGR_Taplow_gravel_member As Integer = 40
        Public Const KC_Kimmeridge_clay As Integer = 41
        Public Const TFD_Tidal_flat_deposits As Integer = 42
        Public Const BA_Barton_group As Integer = 43
        Public Const EN_Enville_member As Integer = 44
        Public Const TRD_Tidal_River_Or_Creek_deposits As Integer = 45
        Public Const Loam As Integer = 46
        Public Const PUMC_Mudstone As Integer = 47
        Public Const PUMC_Siltstone As Integer = 48
        Public Const Headon_hill_formation As Integer = 49
        Public Const Headon_hill_formation_Fishbourne_beds As Integer = 50
        Public Const Headon_hill_formation_Cliff_End_Member As Integer = 51
        Public Const Headon_hill_formation_Nettlestone_member As Integer = 52
        Public Const Headon_hill_formation_Osbourne_beds As Integer = 53
        ''' <summary>
        ''' This is the highest code, not a count, so arrays sized with it hold 54 entries (0 to
        ''' 53). A new soil needs a new constant, this value raised, and a case in both
        ''' ReturnDescription and ReturnPrefferedName.
        ''' </summary>
        Public Const NumberOfKnownSoils As Integer = 53

        ''' <summary>
        ''' Returns the full name for a soil code. Case order does not matter. Codes without a case
        ''' return a single space, not an empty string.
        ''' </summary>
        Public Shared Function ReturnDescription(ByRef Type As Integer) As String
            ' The Type argument is compared by value against the constants, and since they are all
            ' distinct, at most one case can match. For example, Type 8 returns "London Clay",
            ' while Type 54 or -1 falls to Case Else. Type is passed ByRef but only read, so the
            ' caller's variable is never changed.
            Select Case Type
                Case MOD_KnownSoils.KnownSoil.GeneralSoil
                    Return "Not defined"
                Case MOD_KnownSoils.KnownSoil.BostonBlueClay
                    Return "Boston blue clay"
                ' This case is out of numeric order. That is harmless because Select Case matches
                ' by value, not by position.
                Case MOD_KnownSoils.KnownSoil.BostonBlueClay_Crust
                    Return "Boston blue clay crust"
                Case MOD_KnownSoils.KnownSoil.MaineOrganicClay
                    Return "Maine organic clay"
                Case MOD_KnownSoils.KnownSoil.BangkokClay
                    Return "Bangkok clay"
                Case MOD_KnownSoils.KnownSoil.AtchafalayaClay
                    Return "Atchafalaya clay"
                Case MOD_KnownSoils.KnownSoil.AGS_Clay
                    Return "AGS clay"
                Case MOD_KnownSoils.KnownSoil.Connecticut_Varved_Clay
                    Return "Connecticut varved clay"
                Case MOD_KnownSoils.KnownSoil.LondonClay
                    Return "London Clay"
                Case MOD_KnownSoils.KnownSoil.SanFranciscoBayMud
                    Return "San Francisco Bay Mud"
                Case MOD_KnownSoils.KnownSoil.ColmaSand
                    Return "Colma Sand"
                Case MOD_KnownSoils.KnownSoil.PotomacGroupClay
                    Return "Potomac Group Clay"
                Case MOD_KnownSoils.KnownSoil.ChicagoClay
                    Return "Chicago Lake Clay"
                Case MOD_KnownSoils.KnownSoil.FernandoFormation
                    Return "Fernando Formation"
                Case MOD_KnownSoils.KnownSoil.GlacialTill
                    Return "Glacial till"
                Case MOD_KnownSoils.KnownSoil.Fill
                    Return "Fill"
                Case MOD_KnownSoils.KnownSoil.LowerBayMud
                    Return "Lower Bay Mud"
                Case MOD_KnownSoils.KnownSoil.OldBayClayCrust
                    Return "Old Bay Clay Crust"
                Case MOD_KnownSoils.KnownSoil.OldBayClay
                    Return "Old Bay Clay"
                Case MOD_KnownSoils.KnownSoil.ThanetSand
                    Return "Thanet Sand"
                Case MOD_KnownSoils.KnownSoil.LodgementTILL
                    Return "Lodgement Till"
                Case MOD_KnownSoils.KnownSoil.Gault_formation
                    Return "Gault Formation"
                Case MOD_KnownSoils.KnownSoil.White_chalk_subgroup
                    Return "White Chalk Subgroup"
                Case MOD_KnownSoils.KnownSoil.Crag_group
                    Return "Crag Group"
                Case MOD_KnownSoils.KnownSoil.Hodder_mudstone_formation
                    Return "Hodder Mudstone Formation"
                Case MOD_KnownSoils.KnownSoil.MMG_Mudstone
                    Return "Mercia Mudstone Group - Mudstone"
                Case MOD_KnownSoils.KnownSoil.MMG_Sandstone
                    Return "Mercia Mudstone Group - Sandstone"
                Case MOD_KnownSoils.KnownSoil.MMG_Siltstone
                    Return "Mercia Mudstone Group - Siltstone"
                Case MOD_KnownSoils.KnownSoil.MMG_Gypsum
                    Return "Mercia Mudstone Group - Gypsum"
                Case MOD_KnownSoils.KnownSoil.Lambeth_group_WRB
                    Return "Lambeth Group - Woolwich & Reading Beds"
                Case MOD_KnownSoils.KnownSoil.Lambeth_group_UPR
                    Return "Lambeth Group - Upnor Formation"
                Case MOD_KnownSoils.KnownSoil.Lambeth_group_Clay
                    Return "Lambeth Group - Clay"
                Case MOD_KnownSoils.KnownSoil.Lambeth_group_SandGravel
                    Return "Lambeth Group - Sand and Gravel"
                Case MOD_KnownSoils.KnownSoil.Upper_limestone_formation_UK
                    Return "Upper Limestone Formation"
                Case MOD_KnownSoils.KnownSoil.Colluvium
                    Return "Colluvium"
                Case MOD_KnownSoils.KnownSoil.BoulderClay
                    Return "Boulder Clay"
                Case MOD_KnownSoils.KnownSoil.Oxford_clay
                    Return "Oxford Clay"
                Case MOD_KnownSoils.KnownSoil.LGS_Lower_greensand_group
                    Return "Lower Greensand Group"
                Case MOD_KnownSoils.KnownSoil.Ampthill_clay
                    Return "Ampthill Clay"
                Case MOD_KnownSoils.KnownSoil.COD_Coombe_deposits
                    Return "Coombe Deposits"
                Case MOD_KnownSoils.KnownSoil.TPGR_Taplow_gravel_member
                    Return "Taplow Gravel Member"
                Case MOD_KnownSoils.KnownSoil.KC_Kimmeridge_clay
                    Return "Kimmeridge Clay"
                Case MOD_KnownSoils.KnownSoil.TFD_Tidal_flat_deposits
                    Return "Tidal Flat Deposits"
                Case MOD_KnownSoils.KnownSoil.BA_Barton_group
                    Return "Barton Group"
                Case MOD_KnownSoils.KnownSoil.EN_Enville_member
                    Return "Enville Member"
                Case MOD_KnownSoils.KnownSoil.TRD_Tidal_River_Or_Creek_deposits
                    Return "Tidal River or Creek Deposits"
                Case MOD_KnownSoils.KnownSoil.Loam
                    Return "Loam"
                Case MOD_KnownSoils.KnownSoil.PUMC_Mudstone
                    Return "PUMC - Mudstone"
                Case MOD_KnownSoils.KnownSoil.PUMC_Siltstone
                    Return "PUMC - Siltstone"
                Case MOD_KnownSoils.KnownSoil.Headon_hill_formation
                    Return "Headon Hill Formation"
                Case MOD_KnownSoils.KnownSoil.Headon_hill_formation_Fishbourne_beds
                    Return "Headon Hill Formation - Fishbourne Beds"
                Case MOD_KnownSoils.KnownSoil.Headon_hill_formation_Cliff_End_Member
                    Return "Headon Hill Formation - Cliff End Member"
                Case MOD_KnownSoils.KnownSoil.Headon_hill_formation_Nettlestone_member
                    Return "Headon Hill Formation - Nettlestone Member"
                Case MOD_KnownSoils.KnownSoil.Headon_hill_formation_Osbourne_beds
                    Return "Headon Hill Formation - Osbourne Beds"
                ' The fallback is a single space, so a caller that tests for an empty string will
                ' not catch an unknown code. It also means a code inside the 0 to 53 range that is
                ' missing its case would fill its array slot with " " and throw no error.
                Case Else
                    Return " "
            End Select
        End Function

        ''' <summary>
        ''' Returns the short code for a soil. GeneralSoil gives the same text as its full
        ''' description, and unknown codes return a single space.
        ''' </summary>
        Public Shared Function ReturnPrefferedName(ByRef Type As Integer) As String
            ' The matching works the same way as in ReturnDescription. Every short code returned
            ' below is different from every other, so a short code can be turned back into a soil
            ' code by finding its position in GenerateKnownSoilArray(False).
            Select Case Type
                Case MOD_KnownSoils.KnownSoil.GeneralSoil
                    Return "Not defined"
                Case MOD_KnownSoils.KnownSoil.BostonBlueClay
                    Return "BBC"
                Case MOD_KnownSoils.KnownSoil.BostonBlueClay_Crust
                    Return "BBC-OCR"
                Case MOD_KnownSoils.KnownSoil.MaineOrganicClay
                    Return "MOC"
                Case MOD_KnownSoils.KnownSoil.BangkokClay
                    Return "BNGC"
                Case MOD_KnownSoils.KnownSoil.AtchafalayaClay
                    Return "ATC"
                Case MOD_KnownSoils.KnownSoil.AGS_Clay
                    Return "AGS-CL"
                Case MOD_KnownSoils.KnownSoil.Connecticut_Varved_Clay
                    Return "CTC"
                Case MOD_KnownSoils.KnownSoil.LondonClay
                    Return "LNDC"
                Case MOD_KnownSoils.KnownSoil.SanFranciscoBayMud
                    Return "SFBmud"
                Case MOD_KnownSoils.KnownSoil.ColmaSand
                    Return "CS"
                Case MOD_KnownSoils.KnownSoil.PotomacGroupClay
                    Return "PGC"
                Case MOD_KnownSoils.KnownSoil.ChicagoClay
                    Return "CL"
                Case MOD_KnownSoils.KnownSoil.FernandoFormation
                    Return "FF"
                Case MOD_KnownSoils.KnownSoil.GlacialTill
                    Return "GT"
                Case MOD_KnownSoils.KnownSoil.Fill
                    Return "FILL"
                Case MOD_KnownSoils.KnownSoil.LowerBayMud
                    Return "LBMUD"
                Case MOD_KnownSoils.KnownSoil.OldBayClayCrust
                    Return "OBCC"
                Case MOD_KnownSoils.KnownSoil.OldBayClay
                    Return "OBC"
                Case MOD_KnownSoils.KnownSoil.ThanetSand
                    Return "TAB"
                Case MOD_KnownSoils.KnownSoil.LodgementTILL
                    Return "LTILL"
                Case MOD_KnownSoils.KnownSoil.Gault_formation
                    Return "GLT"
                Case MOD_KnownSoils.KnownSoil.White_chalk_subgroup
                    Return "WHCK"
                Case MOD_KnownSoils.KnownSoil.Crag_group
                    Return "CRAG"
                Case MOD_KnownSoils.KnownSoil.Hodder_mudstone_formation
                    Return "HOM"
                Case MOD_KnownSoils.KnownSoil.MMG_Mudstone
                    ' The mudstone entry uses the bare "MMG", which is also the start of the
                    ' sandstone, siltstone and gypsum codes. Matching by prefix would therefore
                    ' hit four soils, so compare whole strings instead.
                    Return "MMG"
                Case MOD_KnownSoils.KnownSoil.MMG_Sandstone
                    Return "MMG_S"
                Case MOD_KnownSoils.KnownSoil.MMG_Siltstone
                    Return "MMG_SI"
                Case MOD_KnownSoils.KnownSoil.MMG_Gypsum
                    Return "MMG_G"
                Case MOD_KnownSoils.KnownSoil.Lambeth_group_WRB
                    Return "LMBE_WRB"
                Case MOD_KnownSoils.KnownSoil.Lambeth_group_UPR
                    Return "LMBE_UPR"
                Case MOD_KnownSoils.KnownSoil.Lambeth_group_Clay
                    Return "LMBE_C"
                Case MOD_KnownSoils.KnownSoil.Lambeth_group_SandGravel
                    Return "LMBE_SG"
                Case MOD_KnownSoils.KnownSoil.Upper_limestone_formation_UK
                    Return "ULGS"
                Case MOD_KnownSoils.KnownSoil.Colluvium
                    Return "COLV"
                Case MOD_KnownSoils.KnownSoil.BoulderClay
                    Return "BOC"
                Case MOD_KnownSoils.KnownSoil.Oxford_clay
                    Return "OXC"
                Case MOD_KnownSoils.KnownSoil.LGS_Lower_greensand_group
                    Return "LGS"
                Case MOD_KnownSoils.KnownSoil.Ampthill_clay
                    Return "AMC"
                Case MOD_KnownSoils.KnownSoil.COD_Coombe_deposits
                    Return "COD"
                Case MOD_KnownSoils.KnownSoil.TPGR_Taplow_gravel_member
                    Return "TPGR"
                Case MOD_KnownSoils.KnownSoil.KC_Kimmeridge_clay
                    Return "KC"
                Case MOD_KnownSoils.KnownSoil.TFD_Tidal_flat_deposits
                    Return "TFD"
                Case MOD_KnownSoils.KnownSoil.BA_Barton_group
                    Return "BA"
                Case MOD_KnownSoils.KnownSoil.EN_Enville_member
                    Return "EN"
                Case MOD_KnownSoils.KnownSoil.TRD_Tidal_River_Or_Creek_deposits
                    Return "TRD"
                Case MOD_KnownSoils.KnownSoil.Loam
                    Return "LOAM"
                Case MOD_KnownSoils.KnownSoil.PUMC_Mudstone
                    Return "PUMC_M"
                Case MOD_KnownSoils.KnownSoil.PUMC_Siltstone
                    Return "PUMC_SI"
                Case MOD_KnownSoils.KnownSoil.Headon_hill_formation
                    ' The bare "HEHI" is also the prefix of the four HEHI_ codes that follow. As
                    ' with MMG, only a whole-string comparison picks out a single soil.
                    Return "HEHI"
                Case MOD_KnownSoils.KnownSoil.Headon_hill_formation_Fishbourne_beds
                    Return "HEHI_FIS"
                Case MOD_KnownSoils.KnownSoil.Headon_hill_formation_Cliff_End_Member
                    Return "HEHI_CLF"
                Case MOD_KnownSoils.KnownSoil.Headon_hill_formation_Nettlestone_member
                    Return "HEHI_NTL"
                Case MOD_KnownSoils.KnownSoil.Headon_hill_formation_Osbourne_beds
                    Return "HEHI_OSB"
                ' Codes outside the range also give a single space here, just as in
                ' ReturnDescription. An unknown code therefore looks the same in both lookups.
                Case Else
                    Return " "
            End Select
        End Function

        ''' <summary>
        ''' Returns 0 for GeneralSoil, ColmaSand, FernandoFormation, GlacialTill and Fill, and 1 for
        ''' every other code, including unknown ones. The PotomacGroupClay and ChicagoClay cases
        ''' fall through to 1, the same as Case Else.
        ''' </summary>
        Public Shared Function ReturnSoilType(ByRef TYPE As Integer) As Integer
            'sorts soils that are materials, from those that are not.
            Dim res As Integer = 1
            ' Each of the five listed codes returns 0 straight away. Every other value, whether it
            ' reaches one of the empty cases or Case Else, leaves the Select and returns res at
            ' its starting value of 1. For example, TYPE 15 (Fill) gives 0, TYPE 12 (ChicagoClay)
            ' gives 1, and TYPE 99 gives 1.
            Select Case TYPE
                Case MOD_KnownSoils.KnownSoil.GeneralSoil
                    Return 0
                Case MOD_KnownSoils.KnownSoil.ColmaSand
                    Return 0
                Case MOD_KnownSoils.KnownSoil.FernandoFormation
                    Return 0
                Case MOD_KnownSoils.KnownSoil.GlacialTill
                    Return 0
                Case MOD_KnownSoils.KnownSoil.Fill
                    Return 0
                ' These empty branches change nothing. To move a code into the 0 group it needs
                ' its own Return 0. Listing it here has no effect. Changing the starting value of
                ' res would change the result for every code that does not return early, including
                ' unknown codes.
                Case MOD_KnownSoils.KnownSoil.PotomacGroupClay
                    'do nothing
                Case MOD_KnownSoils.KnownSoil.ChicagoClay
                    'do nothing.
                Case Else
                    'do nothing.
            End Select
            ' Only codes that did not return early get here, and nothing in the Select assigns to
            ' res. So this line always returns 1.
            Return res
        End Function
        ''' <summary>
        ''' Builds one entry per code from 0 to NumberOfKnownSoils, so a list index maps straight
        ''' back to its code. OptFull selects full names; otherwise short codes are returned.
        ''' </summary>
        Public Shared Function GenerateKnownSoilArray(ByVal OptFull As Boolean) As String()
            'returns a string array of known materials.

            If OptFull = True Then
                'return full names.
                Dim Res1(MOD_KnownSoils.KnownSoil.NumberOfKnownSoils) As String
                ' The upper bound is inclusive, so the loop runs for codes 0 through 53, which is
                ' 54 passes and one per array slot. If NumberOfKnownSoils is raised without adding
                ' a case, the new slot gets the single-space fallback.
                For i = 0 To MOD_KnownSoils.KnownSoil.NumberOfKnownSoils
                    ' The counter i is passed to a ByRef parameter. ReturnDescription only reads
                    ' it, so the loop counter is not changed. For example, Res1(19) becomes
                    ' "Thanet Sand".
                    Res1(i) = MOD_KnownSoils.KnownSoil.ReturnDescription(i)
                Next
                ' The array is created fresh on each call. A caller can edit the entries without
                ' affecting later calls or the lookups.
                Return Res1
            Else
                ' This branch is built the same way with short codes, so Res2(i) still belongs to
                ' code i. For example, Res2(8) is "LNDC", and Res2(0) is "Not defined", matching
                ' the full-name array.
                Dim Res2(MOD_KnownSoils.KnownSoil.NumberOfKnownSoils) As String
                For i = 0 To MOD_KnownSoils.KnownSoil.NumberOfKnownSoils
                    ' The counter goes into ReturnPrefferedName ByRef in the same way, and that
                    ' function only reads it as well.
                    Res2(i) = MOD_KnownSoils.KnownSoil.ReturnPrefferedName(i)
                Next
                ' This is also a new array on each call. For every index it lines up with the
                ' array from the full-name branch, so an index chosen in one list can be used to
                ' read the other.
                Return Res2
            End If
        End Function
    End Class


End Module
