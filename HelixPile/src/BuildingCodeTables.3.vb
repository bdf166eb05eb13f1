Partial Module BuildingCodeTables


#Region "前置标准信息库"


    Partial Public Class CodeSet


        ''' <summary>
        ''' Appends six rules keyed by material index, none adding a PileType. Only the first two
        ''' also set the soil exclusion, helical, driven, reduced-limit and label fields.
        ''' </summary>
        Private Sub Set_IBC_2015_CastInPlace()

            Dim Mtr_CastInPlace1 As New CodeRule
            ' Inside the With block, .AlternateSoilCode further down reads from this same new
            ' rule, after the assignments above it.
            With Mtr_CastInPlace1
                .Describe = TextDecoder.Decode("", 61441)
                .UnitSystem = BinaryResources.GetInt(0)
                .RequiredCategory = BinaryResources.GetInt(0)
                .MaterialType.Add(BinaryResources.GetInt(20))
                ' Comparing with <> 0 yields the same flag as CBool in the other builders: zero
                ' gives False and anything else gives True.
                .HasFyLimit = BinaryResources.GetInt(1) <> 0
                .CapacityFactor = BinaryResources.GetDouble(22)
                .HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
                .ResistanceLimit = BinaryResources.GetDouble(8)
                ' The first rule bounds from above with value index 487. The second rule stores
                ' the same index as a lower bound and uses factor index 429 instead of 22.
                .UpperLimit = BinaryResources.GetDouble(487)
                .HasUpperLimit = BinaryResources.GetInt(0) <> 0
                .ExcludedSoilTypes.Add(.AlternateSoilCode)
                .RequiresHelical = BinaryResources.GetInt(0) <> 0
                .ReducedLimit = BinaryResources.GetDouble(486)
                .IsDriven = BinaryResources.GetInt(0) <> 0
                .DrivenLimit = BinaryResources.GetDouble(92)
                .Label = TextDecoder.Decode("", 61692)
            End With
            Entries.Add(Mtr_CastInPlace1)

            Dim Mtr_CastInPlace2 As New CodeRule
            With Mtr_CastInPlace2
                .Describe = TextDecoder.Decode("", 63179)
                .UnitSystem = BinaryResources.GetInt(0)
                .RequiredCategory = BinaryResources.GetInt(0)
                .MaterialType.Add(BinaryResources.GetInt(20))
                .HasFyLimit = BinaryResources.GetInt(1) <> 0
                .CapacityFactor = BinaryResources.GetDouble(429)
                .HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
                .ResistanceLimit = BinaryResources.GetDouble(8)
                .LowerLimit = BinaryResources.GetDouble(487)
                .HasLowerLimit = BinaryResources.GetInt(0) <> 0
                .ExcludedSoilTypes.Add(.AlternateSoilCode)
                .RequiresHelical = BinaryResources.GetInt(0) <> 0
                .ReducedLimit = BinaryResources.GetDouble(486)
                .IsDriven = BinaryResources.GetInt(0) <> 0
                .DrivenLimit = BinaryResources.GetDouble(92)
                .Label = TextDecoder.Decode("", 61692)
            End With
            Entries.Add(Mtr_CastInPlace2)

            Dim Mtr_CastInPlace3 As New CodeRule
            With Mtr_CastInPlace3
                ' Rules three to six set only materials, factor and flags (plus ResistanceLimit on
                ' the sixth). Fields such as ExcludedSoilTypes and Label keep what a new CodeRule
                ' starts with.
                .Describe = TextDecoder.Decode("", 57859)
                .UnitSystem = BinaryResources.GetInt(0)
                .RequiredCategory = BinaryResources.GetInt(0)
                .MaterialType.Add(BinaryResources.GetInt(18))
                .MaterialType.Add(BinaryResources.GetInt(17))
                .HasFyLimit = BinaryResources.GetInt(1) <> 0
                .CapacityFactor = BinaryResources.GetDouble(429)
                .HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            End With
            Entries.Add(Mtr_CastInPlace3)

            Dim Mtr_CastInPlace4 As New CodeRule
            With Mtr_CastInPlace4
                .Describe = TextDecoder.Decode("", 60799)
                .UnitSystem = BinaryResources.GetInt(0)
                .RequiredCategory = BinaryResources.GetInt(0)
                .MaterialType.Add(BinaryResources.GetInt(19))
                .HasFyLimit = BinaryResources.GetInt(1) <> 0
                ' Factor index 5 for material 19 is the only factor among rules three to six that
                ' is not index 429.
                .CapacityFactor = BinaryResources.GetDouble(5)
                .HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            End With
            Entries.Add(Mtr_CastInPlace4)

            Dim Mtr_CastInPlace5 As New CodeRule
            With Mtr_CastInPlace5
                .Describe = TextDecoder.Decode("", 60231)
                .UnitSystem = BinaryResources.GetInt(0)
                .RequiredCategory = BinaryResources.GetInt(0)
                .MaterialType.Add(BinaryResources.GetInt(15))
                .HasFyLimit = BinaryResources.GetInt(1) <> 0
                .CapacityFactor = BinaryResources.GetDouble(429)
                .HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            End With
            Entries.Add(Mtr_CastInPlace5)

            Dim Mtr_CastInPlace6 As New CodeRule
            With Mtr_CastInPlace6
                ' This rule has the same description index as the previous rule. Material 16 and
                ' the added ResistanceLimit index 488 tell them apart, matching the material-16
                ' rule in Set_AASHTO_LRFD6_CastInPlace.
                .Describe = TextDecoder.Decode("", 60231)
                .UnitSystem = BinaryResources.GetInt(0)
                .RequiredCategory = BinaryResources.GetInt(0)
                .MaterialType.Add(BinaryResources.GetInt(16))
                .HasFyLimit = BinaryResources.GetInt(1) <> 0
                .CapacityFactor = BinaryResources.GetDouble(429)
                .HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
                .ResistanceLimit = BinaryResources.GetDouble(488)
            End With
            Entries.Add(Mtr_CastInPlace6)

        End Sub

        ''' <summary>
        ''' Appends a single rule for pile type index 1 and material index 2. It reuses the steel
        ''' rules' MinCoefficient index 3 but takes ExtraFyLimit from index 195.
        ''' </summary>
        Private Sub Set_IBC_2015_NonPrestressedReinf()

            Dim Mtr_NonPrestressedReinf As New CodeRule
            With Mtr_NonPrestressedReinf
                .Describe = TextDecoder.Decode("", 60529)
                .PileType.Add(BinaryResources.GetInt(1))
                .UnitSystem = BinaryResources.GetInt(0)
                .RequiredCategory = BinaryResources.GetInt(0)
                .MaterialType.Add(BinaryResources.GetInt(2))
                .HasFyLimit = BinaryResources.GetInt(1) <> 0
                .CapacityFactor = BinaryResources.GetDouble(22)
                .HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
                .MinCoefficient = BinaryResources.GetDouble(3)
                .ExtraFyLimit = BinaryResources.GetDouble(195)
            End With
            Entries.Add(Mtr_NonPrestressedReinf)

        End Sub

    End Class


#End Region


End Module
