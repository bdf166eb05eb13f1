' Turns an integer load-type index into a text label and a pair of factors read from a
' SoilCodeCase, and returns all three through ByRef arguments. SetSoilCaseLoadFactors runs a
' series of blocks in a fixed order: 0 to 26, above 72, 95 and 96, 127 to 218, then 173 to 177. A
' later block overwrites what an earlier one set for the same index. The flags
' UseExtendedAASHTOdefinitions, HasExtendedBS_6349_definitions, HasFloodFactor and
' HasAS1170Factors on the case choose between per-load FS_ ranges and the older shared F_ factors.
Partial Module SoilCodeDefaults

#Region "Other"

#Region "Set Soil Case factor"

    ''' <summary>
    ''' The sub only reads a, the load-type index, and b. c receives the first factor, a ValMax or
    ''' an F_ field without "favor". d receives the second, the matching ValMin or the "favor", DR
    ''' or zero value. e receives the label. Only e is cleared on entry, so when no block handles a,
    ''' for example a = 50, c and d come back holding whatever the caller passed in.
    ''' </summary>
    Public Sub SetSoilCaseLoadFactors(ByRef a As Integer, ByRef b As SoilCodeCase, ByRef c As Double, ByRef d As Double, ByRef e As String)

        ' Added support from dgn database.
        e = ""

        ' n is a copy of a that only the two 0 to 26 selects use; every later block tests a
        ' directly.
        Dim n As Integer

        ' The older scheme has only two factor pairs. The permanent loads, index 0 and 3 through
        ' 11, share F_LP and F_LPfavor. Index 1 and 12 through 26 share F_LV and F_LVfavor. EQ is
        ' the one exception.
        If b.UseExtendedAASHTOdefinitions = False Then ' old default values

            n = a
            Select Case n
                Case 0 ' DC

                    e = "DC"
                    c = b.F_LP
                    d = b.F_LPfavor
                Case 1 'LL

                    e = "LL"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 2 ' EQ

                    e = "EQ"
                    c = b.F_EQ
                    ' EQ has no second factor in the older scheme, so d is forced to 0 rather than
                    ' read from the case.
                    d = 0
                Case 3 ' CR

                    e = "CR"
                    c = b.F_LP
                    d = b.F_LPfavor
                Case 4 ' DW

                    e = "DW"
                    c = b.F_LP
                    d = b.F_LPfavor
                Case 5 ' DDRAG

                    e = "DDRAG"
                    c = b.F_LP
                    d = b.F_LPfavor
                Case 6 ' EH

                    e = "EH"
                    c = b.F_LP
                    d = b.F_LPfavor

                Case 7 ' EL

                    e = "EL"
                    c = b.F_LP
                    d = b.F_LPfavor

                Case 8 ' ES 

                    e = "ES"
                    c = b.F_LP
                    d = b.F_LPfavor
                Case 9 ' EV

                    e = "EV"
                    c = b.F_LP
                    d = b.F_LPfavor
                Case 10 ' PS

                    e = "PS"
                    c = b.F_LP
                    d = b.F_LPfavor
                Case 11 ' SH

                    e = "SH"
                    c = b.F_LP
                    d = b.F_LPfavor
                Case 12 ' BR

                    e = "BR"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 13 ' CE

                    e = "CE"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 14 ' CT

                    e = "CT"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 15 ' CV

                    e = "CV"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 16 ' FR

                    e = "FR"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 17 ' LF

                    e = "LF"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 18 ' IM

                    e = "IM"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 19 ' LS

                    e = "LS"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 20 ' PL

                    e = "PL"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 21 ' SE

                    e = "SE"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 22 ' TG

                    e = "TG"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 23 ' TU

                    e = "TU"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 24 ' WA

                    e = "WA"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 25 ' WL

                    e = "WL"
                    c = b.F_LV
                    d = b.F_LVfavor
                Case 26 ' WS

                    e = "WS"
                    c = b.F_LV
                    d = b.F_LVfavor
            End Select

        Else

            ' ADDED FOR EXTENDED DEFINITIONS OF SOIL CODES ACCORDING TO DGN FILES. 30/06/2023

            n = a
            ' In the extended scheme each index reads its own FS_ range, with c from ValMax and d
            ' from ValMin. Indices above 26 are not handled here and fall through to the later
            ' blocks.
            Select Case n

                Case 0 ' DC

                    e = "DC"
                    c = b.FS_DeadLoad.ValMax
                    d = b.FS_DeadLoad.ValMin
                Case 1 'LL

                    e = "LL"
                    c = b.FS_LiveLoad.ValMax
                    d = b.FS_LiveLoad.ValMin
                Case 2 ' EQ

                    e = "EQ"
                    c = b.FS_EQ.ValMax
                    d = b.FS_EQ.ValMin
                Case 3 ' CR

                    e = "CR"
                    c = b.FS_CR.ValMax
                    d = b.FS_CR.ValMin
                Case 4 ' DW

                    e = "DW"
                    c = b.FS_DW.ValMax
                    d = b.FS_DW.ValMin
                Case 5 ' DDRAG

                    e = "DDRAG"
                    c = b.FS_DDRAG.ValMax
                    d = b.FS_DDRAG.ValMin
                Case 6 ' EH

                    e = "EH"
                    c = b.FS_EH.ValMax
                    d = b.FS_EH.ValMin
                Case 7 ' EL

                    e = "EL"
                    c = b.FS_EL.ValMax
                    d = b.FS_EL.ValMin
                Case 8 ' ES 

                    e = "ES"
                    c = b.FS_ES.ValMax
                    d = b.FS_ES.ValMin
                Case 9 ' EV

                    e = "EV"
                    c = b.FS_EV.ValMax
                    d = b.FS_EV.ValMin
                Case 10 ' PS

                    e = "PS"
                    c = b.FS_PS.ValMax
                    d = b.FS_PS.ValMin
                Case 11 ' SH

                    e = "SH"
                    c = b.FS_SH.ValMax
                    d = b.FS_SH.ValMin
                Case 12 ' BR

                    e = "BR"
                    c = b.FS_BR.ValMax
                    d = b.FS_BR.ValMin
                Case 13 ' CE

                    e = "CE"
                    c = b.FS_CE.ValMax
                    d = b.FS_CE.ValMin
                Case 14 ' CT

                    e = "CT"
                    c = b.FS_CT.ValMax
                    d = b.FS_CT.ValMin
                Case 15 ' CV

                    e = "CV"
                    c = b.FS_CV.ValMax
                    d = b.FS_CV.ValMin
                Case 16 ' FR

                    e = "FR"
                    c = b.FS_FR.ValMax
                    d = b.FS_FR.ValMin
                Case 17 ' LF

                    e = "LF"
                    ' LF has no range of its own and reads FS_Other instead.
                    c = b.FS_Other.ValMax
                    d = b.FS_Other.ValMin
                Case 18 ' IM

                    e = "IM"
                    c = b.FS_IM.ValMax
                    d = b.FS_IM.ValMin
                Case 19 ' LS

                    e = "LS"
                    c = b.FS_LS.ValMax
                    d = b.FS_LS.ValMin
                Case 20 ' PL

                    e = "PL"
                    c = b.FS_PL.ValMax
                    d = b.FS_PL.ValMin
                Case 21 ' SE

                    e = "SE"
                    c = b.FS_SE.ValMax
                    d = b.FS_SE.ValMin
                Case 22 ' TG

                    e = "TG"
                    c = b.FS_TG.ValMax
                    d = b.FS_TG.ValMin
                Case 23 ' TU

                    e = "TU"
                    c = b.FS_TU.ValMax
                    d = b.FS_TU.ValMin
                Case 24 ' WA

                    e = "WA"
                    c = b.FS_WA.ValMax
                    d = b.FS_WA.ValMin
                Case 25 ' WL

                    e = "WL"
                    c = b.FS_WL.ValMax
                    d = b.FS_WL.ValMin
                Case 26 ' WS

                    e = "WS"
                    c = b.FS_WS.ValMax
                    d = b.FS_WS.ValMin
            End Select

        End If

        ' Indices above 72 get no values from the 0 to 26 selects, so this block is where they
        ' first receive factors. It runs whatever UseExtendedAASHTOdefinitions is set to, and that
        ' flag only matters below for the live-load default.
        If a > 72 Then

            ' With BS 6349 definitions, indices 73 to 85 each read their own FS_ range. Any other
            ' index above 72 leaves c, d and e unchanged here, including 86 to 90, which only the
            ' Else branch handles.
            If b.HasExtendedBS_6349_definitions Then

                Select Case a

                    ' Labels in this branch carry no suffix, so the same index gives "WT" here but
                    ' "WT AASHTO " when BS 6349 definitions are off.
                    Case 73 ' WT

                        e = "WT"
                        c = b.FS_WT.ValMax
                        d = b.FS_WT.ValMin

                    Case 74 ' WV

                        e = "WV"
                        c = b.FS_WV.ValMax
                        d = b.FS_WV.ValMin

                    Case 75 ' FA AXIAL TENSILE

                        e = "FA_T"
                        c = b.FS_FA_T.ValMax
                        d = b.FS_FA_T.ValMin

                    Case 76 ' FA AXIAL COMPRESSION

                        e = "FA_C"
                        c = b.FS_FA_C.ValMax
                        d = b.FS_FA_C.ValMin

                    Case 77 ' FA LATERAL SHEAR 

                        e = "FA_L"
                        c = b.FS_FA_L.ValMax
                        d = b.FS_FA_L.ValMin

                    Case 78 ' FA BENDING SHEAR 

                        e = "FA_B"
                        c = b.FS_FA_B.ValMax
                        d = b.FS_FA_B.ValMin

                    Case 79 ' BT Differential Settlement 

                        e = "BT_D"
                        c = b.FS_BT_D.ValMax
                        d = b.FS_BT_D.ValMin

                    Case 80 ' MR 

                        e = "MR"
                        c = b.FS_MR.ValMax
                        d = b.FS_MR.ValMin

                    Case 81 ' MR_E

                        e = "MR_E"
                        c = b.FS_MR_E.ValMax
                        d = b.FS_MR_E.ValMin

                    Case 82 ' TH

                        e = "TH"
                        c = b.FS_TH.ValMax
                        d = b.FS_TH.ValMin

                    Case 83 ' SNOW

                        e = "SNOW"
                        c = b.FS_SNOW.ValMax
                        d = b.FS_SNOW.ValMin

                    Case 84 '' CRANE LL

                        e = "CRANE_LL"
                        c = b.FS_CRANE_LL.ValMax
                        d = b.FS_CRANE_LL.ValMin

                    Case 85 '' CRANE DL

                        e = "CRANE_DL"
                        c = b.FS_CRANE_DL.ValMax
                        d = b.FS_CRANE_DL.ValMin

                End Select

            Else

                ' Without BS 6349 definitions, every index above 72 first gets the live-load pair
                ' before any label is chosen. This default is what indices such as 91 or 137 keep
                ' when no later block replaces it.
                Dim addExplanation As String = "AASHTO "

                ' This choice follows the 0 to 26 selection, so these indices use the same
                ' live-load source as index 1 under whichever scheme the case uses.
                If b.UseExtendedAASHTOdefinitions Then
                    c = b.FS_LiveLoad.ValMax
                    d = b.FS_LiveLoad.ValMin
                Else
                    c = b.F_LV
                    d = b.F_LVfavor
                End If

                ' Indices 73 to 82 keep the live-load pair and only get a label with the suffix.
                ' Because addExplanation ends in a space, a = 73 yields "WT AASHTO " including a
                ' final space.
                Select Case a

                    Case 73 ' WT

                        e = "WT " & addExplanation

                    Case 74 ' WV

                        e = "WV " & addExplanation

                    Case 75 ' FA AXIAL TENSILE

                        e = "FA_T " & addExplanation
                    Case 76 ' FA AXIAL COMPRESSION

                        e = "FA_C " & addExplanation
                    Case 77 ' FA LATERAL SHEAR 

                        e = "FA_L " & addExplanation
                    Case 78 ' FA BENDING SHEAR 

                        e = "FA_B " & addExplanation
                    Case 79 ' BT Differential Settlement 

                        e = "BT_D " & addExplanation

                    Case 80 ' MR 

                        e = "MR " & addExplanation
                    Case 81 ' MR_E

                        e = "MR_E " & addExplanation
                    Case 82 'TH

                        e = "TH " & addExplanation

                    ' Indices 83 to 85 match but do nothing, so in this branch they return the
                    ' live-load pair with an empty label. The snow and crane ranges they read
                    ' under BS 6349 sit at 86 to 88 here instead. For example, SNOW is index 83
                    ' with BS 6349 definitions and index 86 without.
                    Case 83

                    Case 84

                    Case 85

                End Select

                ' This second select starts from the live-load default set above. For 86 to 88 the
                ' named range replaces it outright.
                Select Case a

                    Case 86

                        e = "SNOW"
                        c = b.FS_SNOW.ValMax
                        d = b.FS_SNOW.ValMin

                    Case 87

                        e = "CRANE_LL"
                        c = b.FS_CRANE_LL.ValMax
                        d = b.FS_CRANE_LL.ValMin
                    Case 88
                        c = b.FS_CRANE_DL.ValMax
                        d = b.FS_CRANE_DL.ValMin
                        e = "CRANE_DL"

                    Case 89

                        e = "FLOOD COASTAL"
                        ' When HasFloodFactor is False, the flood label comes back with the
                        ' live-load pair from above, not with zeros. The same holds for index 90.
                        If b.HasFloodFactor Then
                            c = b.FS_FLOOD_COASTAL.ValMax
                            d = b.FS_FLOOD_COASTAL.ValMin
                        End If
                    Case 90

                        e = "FLOOD NON COASTAL"
                        If b.HasFloodFactor Then
                            c = b.FS_FLOOD_NONCOASTAL.ValMax
                            d = b.FS_FLOOD_NONCOASTAL.ValMin
                        End If

                End Select

            End If

        End If

        ' AIR and OIL are checked after and outside the flag branches. For 95 and 96 the
        ' accidental ranges therefore always replace the live-load default that the branch without
        ' BS 6349 definitions gave them.
        Select Case a

            Case 95  ' AIR 

                e = "AIR"
                c = b.FS_AccidentalPrimary.ValMax
                d = b.FS_AccidentalPrimary.ValMin

            Case 96   ' OIL 

                e = "OIL"
                c = b.FS_AccidentalSecondary.ValMax
                d = b.FS_AccidentalSecondary.ValMin
        End Select


        ' This block runs after the above-72 block, so for indices 127 to 218 its factors override
        ' that block's live-load default.
        If a >= 127 And a <= 218 Then

            ' The label comes from LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions indexed
            ' directly by a, so that catalog is read at every index from 127 to 218.
            e = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(a)

            ' With AS1170 factors, only 127 to 136 get their own ranges. Indices 137 to 218 keep
            ' whatever c and d held on reaching this point: the live-load pair when BS 6349
            ' definitions are off, and the caller's values when they are on. Without AS1170
            ' factors, every index in the range takes F_LV and F_LVfavor.
            If b.HasAS1170Factors Then

                Select Case a

                    Case 127 'Distributed floor actions
                        c = b.FS_AS1170_FLOORS_DISTRIBUTED.ValMax
                        d = b.FS_AS1170_FLOORS_DISTRIBUTED.ValMin
                    Case 128 'Distributed floor actions for storage(other)'
                        c = b.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMax
                        d = b.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMin
                    Case 129 'Distributed roof actions, USED as floor'
                        c = b.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMax
                        d = b.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMin
                    Case 130 'Distributed roof actions, Other'
                        c = b.FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMax
                        d = b.FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMin
                    Case 131 'Concentrated floor actions
                        c = b.FS_AS1170_FLOORS_CONCENTRATED.ValMax
                        d = b.FS_AS1170_FLOORS_CONCENTRATED.ValMin
                    Case 132 'Concentrated floor actions - Dwellings
                        c = b.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMax
                        d = b.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMin
                    Case 133 'Concentrated roof actions, used as floor
                        c = b.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMax
                        d = b.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMin
                    Case 134 'Concentrated roof actions, other
                        c = b.FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMax
                        d = b.FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMin
                    Case 135 'Concentrated roof action - ballustrades, handrails.
                        c = b.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMax
                        d = b.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMin
                    Case 136 'Long Term Machine/Tare Weight
                        c = b.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMax
                        d = b.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMin
                End Select
            Else

                ' Apply the default.

                d = b.F_LVfavor
                c = b.F_LV
            End If

        End If

        ' This range lies inside the one above and runs after it, so for 173 to 177 it replaces
        ' the factors chosen there while keeping the catalog label in e. For example, a = 175 with
        ' AS1170 factors returns FS_Additional3.ValMax and ValMin. Without AS1170 factors, the
        ' F_LV pair just assigned is overwritten by the water pair, so swapping the two blocks
        ' would change the result for these five indices.
        If a >= 173 And a <= 177 Then
            If b.HasAS1170Factors Then
                Select Case a
                    Case 173
                        c = b.FS_Additional1.ValMax
                        d = b.FS_Additional1.ValMin
                    Case 174
                        c = b.FS_Additional2.ValMax
                        d = b.FS_Additional2.ValMin
                    Case 175
                        c = b.FS_Additional3.ValMax
                        d = b.FS_Additional3.ValMin
                    Case 176
                        c = b.FS_Additional4.ValMax
                        d = b.FS_Additional4.ValMin
                    Case 177
                        c = b.FS_Additional5.ValMax
                        d = b.FS_Additional5.ValMin
                End Select
            Else
                d = b.F_WaterDR
                c = b.F_WaterRES
            End If
        End If

    End Sub

#End Region

#End Region

End Module
