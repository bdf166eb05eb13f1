Partial Module BuildingCodeTables
    Partial Public Class CodeSet

        'Structural Steel
        Private Sub Set_IBC_2015_StructuralSteel()
            ' Each rule is created, filled field by field, then appended with Entries.Add, so
            ' Entries receives the rules in the order of these blocks. Numbers and flags come
            ' through BinaryResources.GetInt and GetDouble rather than literals, so a rule's
            ' values change only with the arguments passed or with that table.
            Dim Codes_Base_Item As New CodeRule
            Codes_Base_Item.Describe = TextDecoder.Decode("", 63389)
            ' PileType takes several entries. This first rule gets three, added in turn, and later
            ' rules in this method use one, three or a literal -1.
            Codes_Base_Item.PileType.Add(BinaryResources.GetInt(2))
            Codes_Base_Item.PileType.Add(BinaryResources.GetInt(15))
            Codes_Base_Item.PileType.Add(BinaryResources.GetInt(0))
            Codes_Base_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Base_Item.RequiredCategory = BinaryResources.GetInt(0)
            Codes_Base_Item.MaterialType.Add(BinaryResources.GetInt(0))
            ' CBool turns the integer lookup into a flag: zero gives False and any other value, 1
            ' or -5 alike, gives True. The same conversion is used for every flag in this method.
            Codes_Base_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Base_Item.CapacityFactor = BinaryResources.GetDouble(17)
            Codes_Base_Item.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Base_Item.MinCoefficient = BinaryResources.GetDouble(3)
            Codes_Base_Item.ExtraFyLimit = BinaryResources.GetDouble(135)
            ' The excluded soil type is read from this same rule's AlternateSoilCode property
            ' after the other fields are set, so whatever CodeRule holds there at this point is
            ' what gets added.
            Codes_Base_Item.ExcludedSoilTypes.Add(Codes_Base_Item.AlternateSoilCode)

            Entries.Add(Codes_Base_Item)

            ' Codes_Item is reused for the remaining rules. Each block first assigns a New
            ' CodeRule, so the PileType, MaterialType and other settings of the rule just appended
            ' are not carried into the next one.
            Dim Codes_Item As New CodeRule
            Codes_Item.Describe = TextDecoder.Decode("", 59773)
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.PileType.Add(BinaryResources.GetInt(1))
            Codes_Item.RequiredCategory = BinaryResources.GetInt(0)
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(0))
            Codes_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(17)
            Codes_Item.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.MinCoefficient = BinaryResources.GetDouble(3)
            Codes_Item.ExtraFyLimit = BinaryResources.GetDouble(135)
            ' IsCast and Label are set only on this rule within this method; the other rules here
            ' keep whatever CodeRule gives them by default.
            Codes_Item.IsCast = CBool(BinaryResources.GetInt(0))
            Codes_Item.Label = TextDecoder.Decode("", 63176)

            Entries.Add(Codes_Item)

            Codes_Item = New CodeRule
            Codes_Item.Describe = TextDecoder.Decode("", 61473)
            Codes_Item.PileType.Add(BinaryResources.GetInt(15))
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.RequiredCategory = BinaryResources.GetInt(0)
            ' The material key is 3 for this rule and the next, where the first two used 0. The
            ' factor key also changes to 22.
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(3))
            Codes_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(22)
            Codes_Item.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.MinCoefficient = BinaryResources.GetDouble(3)
            Codes_Item.ExtraFyLimit = BinaryResources.GetDouble(135)

            Entries.Add(Codes_Item)

            Codes_Item = New CodeRule
            Codes_Item.Describe = TextDecoder.Decode("", 61691)
            Codes_Item.PileType.Add(BinaryResources.GetInt(3))
            Codes_Item.PileType.Add(BinaryResources.GetInt(2))
            Codes_Item.PileType.Add(BinaryResources.GetInt(0))
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.RequiredCategory = BinaryResources.GetInt(0)
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(3))
            Codes_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            ' This rule and the next pair CapacityFactor key 103 with ExtraFyLimit key 487, unlike
            ' the 17 and 135 pairing of the first two rules.
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(103)
            Codes_Item.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.MinCoefficient = BinaryResources.GetDouble(3)
            Codes_Item.ExtraFyLimit = BinaryResources.GetDouble(487)

            Entries.Add(Codes_Item)

            Codes_Item = New CodeRule
            Codes_Item.Describe = TextDecoder.Decode("", 62573)
            Codes_Item.PileType.Add(BinaryResources.GetInt(2))
            Codes_Item.PileType.Add(BinaryResources.GetInt(0))
            Codes_Item.PileType.Add(BinaryResources.GetInt(15))
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.RequiredCategory = BinaryResources.GetInt(0)
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(0))
            Codes_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(103)
            Codes_Item.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.MinCoefficient = BinaryResources.GetDouble(3)
            Codes_Item.ExtraFyLimit = BinaryResources.GetDouble(487)
            ' This rule excludes the value of its own FallbackSoilCode, whereas the first rule
            ' excluded AlternateSoilCode.
            Codes_Item.ExcludedSoilTypes.Add(Codes_Item.FallbackSoilCode)

            Entries.Add(Codes_Item)

            Codes_Item = New CodeRule
            Codes_Item.Describe = TextDecoder.Decode("", 57852)
            Codes_Item.PileType.Add(BinaryResources.GetInt(3))
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            ' RequiredCategory reads key 1 only for this rule in the method; all the others read
            ' key 0.
            Codes_Item.RequiredCategory = BinaryResources.GetInt(1)
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(20))
            Codes_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            ' Math.Round keeps as many decimals as the GetInt lookup returns and rounds midpoints
            ' to the even digit, so with two decimals 1.125 becomes 1.12. A digit count outside 0
            ' to 15 throws ArgumentOutOfRangeException.
            Codes_Item.CapacityFactor = Math.Round(BinaryResources.GetDouble(489), BinaryResources.GetInt(2))
            Codes_Item.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            ' MinCoefficient switches to key 8 here and in the last rule, and neither rule sets
            ' ExtraFyLimit, so that field keeps CodeRule's default for both.
            Codes_Item.MinCoefficient = BinaryResources.GetDouble(8)
            Entries.Add(Codes_Item)

            Codes_Item = New CodeRule
            Codes_Item.Describe = TextDecoder.Decode("", 61005)
            ' The -1 is written as a literal rather than looked up, so this pile type entry does
            ' not depend on the resource table.
            Codes_Item.PileType.Add(-1)
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.RequiredCategory = BinaryResources.GetInt(0)
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(3))
            Codes_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(111)
            Codes_Item.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.MinCoefficient = BinaryResources.GetDouble(8)
            Entries.Add(Codes_Item)
        End Sub


        'Non - Prestressed Reinforcement, Tension
        Private Sub Set_IBC_2015_NonPrestressedReinf_Tension()

            ' All three rules in this section set RequiredCategory to the literal -1 and take
            ' material key 2, where the steel rules above use a lookup for the category.
            Dim Codes_Item As New CodeRule
            Codes_Item.Describe = TextDecoder.Decode("", 59717)
            Codes_Item.PileType.Add(BinaryResources.GetInt(15))
            Codes_Item.PileType.Add(BinaryResources.GetInt(2))
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.RequiredCategory = -1
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(2))
            Codes_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(111)
            Codes_Item.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            ' HasUpperLimit and UpperLimit are assigned separately, so the limit value from key
            ' 368 is stored whether the flag converts to True or False.
            Codes_Item.HasUpperLimit = CBool(BinaryResources.GetInt(0))
            Codes_Item.UpperLimit = BinaryResources.GetDouble(368)
            Entries.Add(Codes_Item)

            Codes_Item = New CodeRule
            ' This rule and the next share Describe key 59345 and the same factor keys 17, 3 and
            ' 306. They differ in pile types, and only this one sets the lower-limit pair. Neither
            ' sets HasSecondFyLimit, which the first rule in the section does.
            Codes_Item.Describe = TextDecoder.Decode("", 59345)
            Codes_Item.PileType.Add(BinaryResources.GetInt(15))
            Codes_Item.PileType.Add(BinaryResources.GetInt(2))
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.RequiredCategory = -1
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(2))
            Codes_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(17)
            Codes_Item.MinCoefficient = BinaryResources.GetDouble(3)
            Codes_Item.ExtraFyLimit = BinaryResources.GetDouble(306)
            Codes_Item.HasLowerLimit = CBool(BinaryResources.GetInt(0))
            Codes_Item.LowerLimit = BinaryResources.GetDouble(368)
            Entries.Add(Codes_Item)

            Codes_Item = New CodeRule
            Codes_Item.Describe = TextDecoder.Decode("", 59345)
            ' The four pile types here do not overlap the two of the previous rule.
            Codes_Item.PileType.Add(BinaryResources.GetInt(0))
            Codes_Item.PileType.Add(BinaryResources.GetInt(16))
            Codes_Item.PileType.Add(BinaryResources.GetInt(17))
            Codes_Item.PileType.Add(BinaryResources.GetInt(3))
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.RequiredCategory = -1
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(2))
            Codes_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(17)
            Codes_Item.MinCoefficient = BinaryResources.GetDouble(3)
            Codes_Item.ExtraFyLimit = BinaryResources.GetDouble(306)
            Entries.Add(Codes_Item)
        End Sub

        'Structural Steel, Tension
        Private Sub Set_IBC_2015_StructuralSteel_Tension()

            Dim Codes_Item As New CodeRule
            Codes_Item = New CodeRule
            ' Apart from RequiredCategory -1 and its own Describe and Label keys, this rule
            ' repeats the field settings of the second rule in Set_IBC_2015_StructuralSteel.
            Codes_Item.Describe = TextDecoder.Decode("", 63144)
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.PileType.Add(BinaryResources.GetInt(1))
            Codes_Item.RequiredCategory = -1
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(0))
            Codes_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(17)
            Codes_Item.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.MinCoefficient = BinaryResources.GetDouble(3)
            Codes_Item.ExtraFyLimit = BinaryResources.GetDouble(135)
            Codes_Item.IsCast = CBool(BinaryResources.GetInt(0))
            Codes_Item.Label = TextDecoder.Decode("", 61974)
            Entries.Add(Codes_Item)

            Codes_Item = New CodeRule
            Codes_Item.Describe = TextDecoder.Decode("", 57738)
            ' Six pile types share this rule. Apart from RequiredCategory -1, its factor and limit
            ' keys (103, 3 and 487) match the fourth and fifth rules of
            ' Set_IBC_2015_StructuralSteel.
            Codes_Item.PileType.Add(BinaryResources.GetInt(2))
            Codes_Item.PileType.Add(BinaryResources.GetInt(3))
            Codes_Item.PileType.Add(BinaryResources.GetInt(16))
            Codes_Item.PileType.Add(BinaryResources.GetInt(17))
            Codes_Item.PileType.Add(BinaryResources.GetInt(0))
            Codes_Item.PileType.Add(BinaryResources.GetInt(15))
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.RequiredCategory = -1
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(3))
            Codes_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(103)
            Codes_Item.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.MinCoefficient = BinaryResources.GetDouble(3)
            Codes_Item.ExtraFyLimit = BinaryResources.GetDouble(487)
            Entries.Add(Codes_Item)


            Codes_Item = New CodeRule
            Codes_Item.Describe = TextDecoder.Decode("", 62817)
            ' A literal -1 is used for both pile type and category. The material and factor keys
            ' match the last rule of Set_IBC_2015_StructuralSteel.
            Codes_Item.PileType.Add(-1)
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.RequiredCategory = -1
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(3))
            Codes_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(111)
            Codes_Item.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Item.MinCoefficient = BinaryResources.GetDouble(8)
            Entries.Add(Codes_Item)
        End Sub

        ''' <summary>
        ''' Loads the Caltrans tables without clearing Entries and without setting CodeName, so any
        ''' rules already in the list stay ahead of these and CodeName keeps its earlier value.
        ''' </summary>
        Public Sub Set_Caltrans()
            ' CInt converts the decoded text to an Integer. Text that is not numeric throws
            ' InvalidCastException, and fractional text is rounded half to even.
            Me.Edition = CInt(TextDecoder.Decode("", 62895))
            ' Sections are appended in the order Set_Caltrans_Conc, Set_Caltrans_Steel,
            ' Set_Caltrans_Timber. Each of these is public and can also be called on its own,
            ' which appends rules without touching Edition.
            Set_Caltrans_Conc()
            Set_Caltrans_Steel()
            Set_Caltrans_Timber()
        End Sub

        Public Sub Set_Caltrans_Steel()
            Dim Codes_Base_Item As New CodeRule
            Codes_Base_Item.Describe = TextDecoder.Decode("", 59068)
            Codes_Base_Item.PileType.Add(BinaryResources.GetInt(1))
            Codes_Base_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Base_Item.RequiredCategory = BinaryResources.GetInt(1)
            Codes_Base_Item.MaterialType.Add(BinaryResources.GetInt(3))
            ' SecondaryPileTypes gets four entries alongside the single PileType; no other rule in
            ' these tables fills it.
            Codes_Base_Item.SecondaryPileTypes.Add(BinaryResources.GetInt(1))
            Codes_Base_Item.SecondaryPileTypes.Add(BinaryResources.GetInt(3))
            Codes_Base_Item.SecondaryPileTypes.Add(BinaryResources.GetInt(0))
            Codes_Base_Item.SecondaryPileTypes.Add(BinaryResources.GetInt(21))

            Codes_Base_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Base_Item.CapacityFactor = BinaryResources.GetDouble(68)
            ' The excluded value comes from this rule's own DefaultDriveCondition property rather
            ' than from the soil-code properties the IBC rules use.
            Codes_Base_Item.ExcludedSoilTypes.Add(Codes_Base_Item.DefaultDriveCondition)
            ' IsDefaultRule and BaseCapacity are set only on this rule in these tables. CBool
            ' makes the flag True only for a nonzero lookup.
            Codes_Base_Item.IsDefaultRule = CBool(BinaryResources.GetInt(0))
            Codes_Base_Item.BaseCapacity = BinaryResources.GetDouble(490)
            Entries.Add(Codes_Base_Item)

            ' The second steel rule covers two material keys and sets only CapacityFactor, with
            ' key 68 as for the base rule, so its flags and limits keep CodeRule defaults.
            Dim CodeItem As New CodeRule
            CodeItem.Describe = TextDecoder.Decode("", 62641)
            CodeItem.PileType.Add(BinaryResources.GetInt(1))
            CodeItem.UnitSystem = BinaryResources.GetInt(0)
            CodeItem.RequiredCategory = BinaryResources.GetInt(1)
            CodeItem.MaterialType.Add(BinaryResources.GetInt(0))
            CodeItem.MaterialType.Add(BinaryResources.GetInt(2))
            CodeItem.CapacityFactor = BinaryResources.GetDouble(68)
            Entries.Add(CodeItem)
        End Sub

        Public Sub Set_Caltrans_Conc()
            Dim Codes_Base_Item As New CodeRule
            Codes_Base_Item.Describe = TextDecoder.Decode("", 62236)
            Codes_Base_Item.PileType.Add(BinaryResources.GetInt(1))
            Codes_Base_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Base_Item.RequiredCategory = BinaryResources.GetInt(0)

            ' Four material entries share this one rule, so the single CapacityFactor from key 22
            ' applies to each of them.
            Codes_Base_Item.MaterialType.Add(BinaryResources.GetInt(1))
            Codes_Base_Item.MaterialType.Add(BinaryResources.GetInt(18))
            Codes_Base_Item.MaterialType.Add(BinaryResources.GetInt(20))
            Codes_Base_Item.MaterialType.Add(BinaryResources.GetInt(17))

            Codes_Base_Item.HasFyLimit = CBool(BinaryResources.GetInt(1))
            Codes_Base_Item.CapacityFactor = BinaryResources.GetDouble(22)

            Entries.Add(Codes_Base_Item)

            ' The next two rules set no flags at all. Only Describe, pile type, unit system,
            ' category, materials and factor key 429 are given, plus a ResistanceLimit on the last
            ' rule.
            Dim Codes_Item As New CodeRule
            Codes_Item.Describe = TextDecoder.Decode("", 58612)
            Codes_Item.PileType.Add(BinaryResources.GetInt(1))
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.RequiredCategory = BinaryResources.GetInt(0)

            Codes_Item.MaterialType.Add(BinaryResources.GetInt(19))
            Codes_Item.MaterialType.Add(BinaryResources.GetInt(15))
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(429)
            Entries.Add(Codes_Item)

            Codes_Item = New CodeRule
            Codes_Item.Describe = TextDecoder.Decode("", 60457)
            Codes_Item.PileType.Add(BinaryResources.GetInt(3))
            Codes_Item.UnitSystem = BinaryResources.GetInt(0)
            Codes_Item.RequiredCategory = BinaryResources.GetInt(0)

            Codes_Item.MaterialType.Add(BinaryResources.GetInt(16))
            Codes_Item.CapacityFactor = BinaryResources.GetDouble(429)
            ' ResistanceLimit is set only on this rule in the Caltrans concrete section, read from
            ' key 488.
            Codes_Item.ResistanceLimit = BinaryResources.GetDouble(488)
            Entries.Add(Codes_Item)

        End Sub

    End Class
End Module
