' Picks the load factor for one footing in one load case and appends a text trace of how it was
' chosen to the caller's remark. Two candidate factors come from the soil code set when either
' code option is on. A selected load combination can then fix the factor through its entry for
' this group; otherwise the footing's X position against the left surface, together with the
' pile-table toggle, picks one. All trace text collects in staad_cmd and reaches remark only at
' the end.
Partial Module FootingLoadFactors

    Function LoadFactor_Footing(ByRef lc As Integer, ByRef Ftg As FootingModule.Footing, ByRef GroupId As Integer, ByRef cfact As SummaryTableBuilder.DesignSection, ByRef opt As StageListHelpers.StageSettings, ByRef qqu As SoilCodeDefaults.SoilCodeSet, ByRef SoilClass As Integer, ByRef remark As String, ByRef TogglePileTable As Integer, ByRef PileLoadFactorUsed As Boolean, ByRef PileLoadFactor As Double) As Double
        Dim staad_cmd As String = Nothing

        LoadFactor_Footing = BinaryResources.GetDouble(9)
        Dim idxLoadCombination As Integer = -1
        Dim Factor1 As Double = BinaryResources.GetDouble(9)
        Dim Factor2 As Double = BinaryResources.GetDouble(9)
        Dim UBj As Integer
        Dim UB1 As Integer
        Dim xmax As Double
        Dim tip As String

        Dim itemUB As Integer

        ' Clamps the load case to the upper bound of Ftg.IsActive so the pressure lookup stays in
        ' range; for example, lc = 7 with an upper bound of 4 reads Pressures(4).
        itemUB = System.Math.Min(lc, Ftg.IsActive.GetUpperBound(BinaryResources.GetInt(1)))
        staad_cmd &= TextDecoder.Decode("", 63604)
        staad_cmd &= TextDecoder.Decode("", 57988) & lc & TextDecoder.Decode("", 57424) & GroupId & TextDecoder.Decode("", 60566) & Ftg.Name & TextDecoder.Decode("", 59604) & System.Math.Round(Ftg.BaseElevation, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61784) & System.Math.Round(Ftg.CenterX, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62537) & System.Math.Round(Ftg.CenterY, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62982) & System.Math.Round(Ftg.Pressures(itemUB), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63604)
        tip = TextDecoder.Decode("", 59065)

        ' Both code options read the same two fields, so SoilClass must be a valid index into
        ' qqu.Cases. With neither option on, only Factor1 is reset and Factor2 keeps its initial
        ' resource value.
        If opt.SoilCode_Use Then
            Factor1 = qqu.Cases(SoilClass).F_LP
            Factor2 = qqu.Cases(SoilClass).F_LPfavor
        ElseIf opt.UseMultipleCodes Then
            Factor1 = qqu.Cases(SoilClass).F_LP
            Factor2 = qqu.Cases(SoilClass).F_LPfavor
        Else
            Factor1 = BinaryResources.GetDouble(9)
        End If

        ' Factor1 is the result unless a combination entry or the position rule below replaces it.
        LoadFactor_Footing = Factor1

        If cfact.UseLoadCombination And cfact.LoadCombinationIndex >= BinaryResources.GetInt(1) Then
            Try
                UBj = LoadCombinations.GetUpperBound(BinaryResources.GetInt(1))
                idxLoadCombination = cfact.LoadCombinationIndex
                ' An index above the upper bound is only traced and then drops to the position
                ' rule, the same place the Catch path ends up.
                If (idxLoadCombination > UBj) Then
                    staad_cmd &= TextDecoder.Decode("", 62481) & cfact.LoadCombinationIndex & TextDecoder.Decode("", 63412) & UBj & TextDecoder.Decode("", 63604)
                    staad_cmd &= TextDecoder.Decode("", 59498)
                    GoTo Label_00
                Else
                    ' Codes -1, 0 and 1 settle the factor and jump past the position rule. Code 2,
                    ' or any other value, leaves the Select and continues to the position rule.
                    ' GroupId must be a valid index into FootingFactors, or the Catch handles it.
                    Select Case LoadCombinations(idxLoadCombination).FootingFactors(GroupId).Factor
                        Case -1
                            LoadFactor_Footing = BinaryResources.GetDouble(8)
                            staad_cmd &= TextDecoder.Decode("", 58199) & idxLoadCombination & TextDecoder.Decode("", 59675)
                            GoTo Label_01
                        Case 0
                            LoadFactor_Footing = Factor1
                            staad_cmd &= TextDecoder.Decode("", 58459) & idxLoadCombination & TextDecoder.Decode("", 59848) & LoadFactor_Footing & TextDecoder.Decode("", 63604)
                            GoTo Label_01
                        Case 1
                            LoadFactor_Footing = Factor2
                            staad_cmd &= TextDecoder.Decode("", 58717) & idxLoadCombination & TextDecoder.Decode("", 59848) & LoadFactor_Footing & TextDecoder.Decode("", 63604)
                            GoTo Label_01
                        Case 2
                            staad_cmd &= TextDecoder.Decode("", 63342) & idxLoadCombination & TextDecoder.Decode("", 60472)
                    End Select
                End If
            Catch ex As Exception
                staad_cmd &= TextDecoder.Decode("", 62481) & cfact.LoadCombinationIndex & TextDecoder.Decode("", 58920)
                staad_cmd &= TextDecoder.Decode("", 59498)
            End Try
        End If
Label_00:

        ' xmax is the X of the last point of opt.LeftSurface, so that array must not be empty.
        UB1 = opt.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
        xmax = opt.LeftSurface(UB1).X
        ' A toggle at or below the threshold gives Factor1 at or left of xmax and Factor2 to its
        ' right, and a higher toggle swaps them. For example, with xmax = 10 and CenterX = 12, a
        ' low toggle yields Factor2.
        If TogglePileTable <= BinaryResources.GetInt(1) Then
            If Ftg.CenterX <= xmax Then
                LoadFactor_Footing = Factor1
                staad_cmd &= TextDecoder.Decode("", 57479) & tip & TextDecoder.Decode("", 61340) & LoadFactor_Footing & TextDecoder.Decode("", 63604)
            Else
                LoadFactor_Footing = Factor2
                staad_cmd &= TextDecoder.Decode("", 60306) & tip & TextDecoder.Decode("", 61340) & LoadFactor_Footing & TextDecoder.Decode("", 63604)
            End If
        Else
            If Ftg.CenterX <= xmax Then
                LoadFactor_Footing = Factor2
                staad_cmd &= TextDecoder.Decode("", 61568) & tip & TextDecoder.Decode("", 61340) & LoadFactor_Footing & TextDecoder.Decode("", 63604)
            Else
                LoadFactor_Footing = Factor1
                staad_cmd &= TextDecoder.Decode("", 61470) & tip & TextDecoder.Decode("", 61340) & LoadFactor_Footing & TextDecoder.Decode("", 63604)
            End If
        End If

Label_01:

        ' Every path reaches this scaling. For example, a factor of 1.5 with PileLoadFactor 1.25
        ' gives 1.2. A zero PileLoadFactor gives an infinite or NaN Double.
        If PileLoadFactorUsed Then
            Dim Fa As Double = LoadFactor_Footing
            LoadFactor_Footing = LoadFactor_Footing / PileLoadFactor
            staad_cmd &= TextDecoder.Decode("", 61446) & System.Math.Round(Fa, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58102) & System.Math.Round(PileLoadFactor, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61528) & System.Math.Round(LoadFactor_Footing, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63604)
        End If

        staad_cmd &= TextDecoder.Decode("", 62590) & GroupId & TextDecoder.Decode("", 62547)
        ' remark is ByRef, so the caller receives the trace while the function returns only the
        ' factor.
        remark &= staad_cmd
    End Function


End Module
